<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormMenuEdit
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMenuEdit))
        Me._B_Cnl = New System.Windows.Forms.Button
        Me._B_OK = New System.Windows.Forms.Button
        Me._L01 = New System.Windows.Forms.Label
        Me._L02 = New System.Windows.Forms.Label
        Me._TB_Full = New System.Windows.Forms.TextBox
        Me._TB_Text = New System.Windows.Forms.TextBox
        Me._L03 = New System.Windows.Forms.Label
        Me._TB_File = New System.Windows.Forms.TextBox
        Me._B_ReMake = New System.Windows.Forms.Button
        Me._L_Drop = New System.Windows.Forms.Label
        Me._ChkB_Hold = New System.Windows.Forms.CheckBox
        Me._B_Min = New System.Windows.Forms.Button
        Me._L04 = New System.Windows.Forms.Label
        Me._TB_Switch = New System.Windows.Forms.TextBox
        Me._B_Switch = New System.Windows.Forms.Button
        Me._TT = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        '_B_Cnl
        '
        Me._B_Cnl.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._B_Cnl.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._B_Cnl.Location = New System.Drawing.Point(386, 132)
        Me._B_Cnl.Name = "_B_Cnl"
        Me._B_Cnl.Size = New System.Drawing.Size(71, 27)
        Me._B_Cnl.TabIndex = 14
        Me._B_Cnl.Text = "閉じる"
        Me._B_Cnl.UseVisualStyleBackColor = True
        '
        '_B_OK
        '
        Me._B_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._B_OK.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me._B_OK.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._B_OK.ForeColor = System.Drawing.Color.Black
        Me._B_OK.Location = New System.Drawing.Point(330, 132)
        Me._B_OK.Name = "_B_OK"
        Me._B_OK.Size = New System.Drawing.Size(56, 27)
        Me._B_OK.TabIndex = 13
        Me._B_OK.Text = "更新"
        Me._TT.SetToolTip(Me._B_OK, "メニューデータ更新")
        Me._B_OK.UseVisualStyleBackColor = False
        '
        '_L01
        '
        Me._L01.AutoSize = True
        Me._L01.Location = New System.Drawing.Point(19, 6)
        Me._L01.Name = "_L01"
        Me._L01.Size = New System.Drawing.Size(41, 12)
        Me._L01.TabIndex = 3
        Me._L01.Text = "項目名"
        '
        '_L02
        '
        Me._L02.AutoSize = True
        Me._L02.Location = New System.Drawing.Point(1, 32)
        Me._L02.Name = "_L02"
        Me._L02.Size = New System.Drawing.Size(59, 12)
        Me._L02.TabIndex = 4
        Me._L02.Text = "メニューパス"
        '
        '_TB_Full
        '
        Me._TB_Full.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._TB_Full.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me._TB_Full.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._TB_Full.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._TB_Full.Location = New System.Drawing.Point(64, 26)
        Me._TB_Full.Name = "_TB_Full"
        Me._TB_Full.ReadOnly = True
        Me._TB_Full.Size = New System.Drawing.Size(393, 23)
        Me._TB_Full.TabIndex = 1
        Me._TB_Full.TabStop = False
        '
        '_TB_Text
        '
        Me._TB_Text.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._TB_Text.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me._TB_Text.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._TB_Text.ImeMode = System.Windows.Forms.ImeMode.On
        Me._TB_Text.Location = New System.Drawing.Point(64, 1)
        Me._TB_Text.Name = "_TB_Text"
        Me._TB_Text.Size = New System.Drawing.Size(393, 23)
        Me._TB_Text.TabIndex = 0
        '
        '_L03
        '
        Me._L03.AutoSize = True
        Me._L03.Location = New System.Drawing.Point(31, 58)
        Me._L03.Name = "_L03"
        Me._L03.Size = New System.Drawing.Size(29, 12)
        Me._L03.TabIndex = 6
        Me._L03.Text = "実体"
        '
        '_TB_File
        '
        Me._TB_File.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._TB_File.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me._TB_File.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._TB_File.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._TB_File.Location = New System.Drawing.Point(64, 51)
        Me._TB_File.Name = "_TB_File"
        Me._TB_File.ReadOnly = True
        Me._TB_File.Size = New System.Drawing.Size(393, 23)
        Me._TB_File.TabIndex = 2
        Me._TB_File.TabStop = False
        '
        '_B_ReMake
        '
        Me._B_ReMake.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._B_ReMake.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._B_ReMake.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._B_ReMake.Location = New System.Drawing.Point(280, 103)
        Me._B_ReMake.Name = "_B_ReMake"
        Me._B_ReMake.Size = New System.Drawing.Size(176, 27)
        Me._B_ReMake.TabIndex = 11
        Me._B_ReMake.Text = "サブメニューの再取得"
        Me._B_ReMake.UseVisualStyleBackColor = False
        '
        '_L_Drop
        '
        Me._L_Drop.AllowDrop = True
        Me._L_Drop.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._L_Drop.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._L_Drop.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._L_Drop.Location = New System.Drawing.Point(5, 103)
        Me._L_Drop.Name = "_L_Drop"
        Me._L_Drop.Size = New System.Drawing.Size(189, 57)
        Me._L_Drop.TabIndex = 4
        Me._L_Drop.Text = "ファイル/URLをここにドロップすると実行"
        Me._L_Drop.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._TT.SetToolTip(Me._L_Drop, "コマンドラインスイッチも有効です")
        '
        '_ChkB_Hold
        '
        Me._ChkB_Hold.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._ChkB_Hold.AutoSize = True
        Me._ChkB_Hold.Checked = True
        Me._ChkB_Hold.CheckState = System.Windows.Forms.CheckState.Checked
        Me._ChkB_Hold.Location = New System.Drawing.Point(198, 139)
        Me._ChkB_Hold.Name = "_ChkB_Hold"
        Me._ChkB_Hold.Size = New System.Drawing.Size(126, 16)
        Me._ChkB_Hold.TabIndex = 12
        Me._ChkB_Hold.Text = "ドロップしても閉じない"
        Me._TT.SetToolTip(Me._ChkB_Hold, "連続してドロップする場合")
        Me._ChkB_Hold.UseVisualStyleBackColor = True
        '
        '_B_Min
        '
        Me._B_Min.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._B_Min.BackColor = System.Drawing.SystemColors.Control
        Me._B_Min.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._B_Min.Location = New System.Drawing.Point(207, 103)
        Me._B_Min.Name = "_B_Min"
        Me._B_Min.Size = New System.Drawing.Size(71, 27)
        Me._B_Min.TabIndex = 10
        Me._B_Min.Text = "最小化"
        Me._B_Min.UseVisualStyleBackColor = False
        '
        '_L04
        '
        Me._L04.AutoSize = True
        Me._L04.Location = New System.Drawing.Point(21, 84)
        Me._L04.Name = "_L04"
        Me._L04.Size = New System.Drawing.Size(39, 12)
        Me._L04.TabIndex = 12
        Me._L04.Text = "スイッチ"
        '
        '_TB_Switch
        '
        Me._TB_Switch.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._TB_Switch.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._TB_Switch.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._TB_Switch.ImeMode = System.Windows.Forms.ImeMode.Off
        Me._TB_Switch.Location = New System.Drawing.Point(64, 76)
        Me._TB_Switch.Name = "_TB_Switch"
        Me._TB_Switch.Size = New System.Drawing.Size(318, 23)
        Me._TB_Switch.TabIndex = 3
        Me._TT.SetToolTip(Me._TB_Switch, "コマンドラインスイッチ(保存はされません)")
        '
        '_B_Switch
        '
        Me._B_Switch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._B_Switch.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._B_Switch.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._B_Switch.Location = New System.Drawing.Point(383, 76)
        Me._B_Switch.Name = "_B_Switch"
        Me._B_Switch.Size = New System.Drawing.Size(75, 23)
        Me._B_Switch.TabIndex = 5
        Me._B_Switch.Text = "スイッチ実行"
        Me._TT.SetToolTip(Me._B_Switch, "コマンドラインスイッチを有効にして実行")
        Me._B_Switch.UseVisualStyleBackColor = False
        '
        'FormMenuEdit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(463, 164)
        Me.ControlBox = False
        Me.Controls.Add(Me._B_Switch)
        Me.Controls.Add(Me._TB_Switch)
        Me.Controls.Add(Me._B_Min)
        Me.Controls.Add(Me._L_Drop)
        Me.Controls.Add(Me._B_ReMake)
        Me.Controls.Add(Me._TB_File)
        Me.Controls.Add(Me._B_Cnl)
        Me.Controls.Add(Me._B_OK)
        Me.Controls.Add(Me._TB_Full)
        Me.Controls.Add(Me._TB_Text)
        Me.Controls.Add(Me._ChkB_Hold)
        Me.Controls.Add(Me._L04)
        Me.Controls.Add(Me._L03)
        Me.Controls.Add(Me._L02)
        Me.Controls.Add(Me._L01)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormMenuEdit"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "項目編集/ドロップ実行"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents _B_Cnl As System.Windows.Forms.Button
    Friend WithEvents _B_OK As System.Windows.Forms.Button

    Friend WithEvents _L01 As System.Windows.Forms.Label
    Friend WithEvents _L02 As System.Windows.Forms.Label
    Friend WithEvents _TB_Full As System.Windows.Forms.TextBox
    Friend WithEvents _L03 As System.Windows.Forms.Label
    Friend WithEvents _TB_File As System.Windows.Forms.TextBox
    Friend WithEvents _B_ReMake As System.Windows.Forms.Button
    Friend WithEvents _L_Drop As System.Windows.Forms.Label
    Friend WithEvents _ChkB_Hold As System.Windows.Forms.CheckBox
    Friend WithEvents _B_Min As System.Windows.Forms.Button
    Friend WithEvents _L04 As System.Windows.Forms.Label
    Friend WithEvents _TB_Switch As System.Windows.Forms.TextBox
    Friend WithEvents _B_Switch As System.Windows.Forms.Button
    Friend WithEvents _TT As System.Windows.Forms.ToolTip
    Friend WithEvents _TB_Text As System.Windows.Forms.TextBox
End Class
