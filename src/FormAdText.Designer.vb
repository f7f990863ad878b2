<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormAdText
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    Friend WithEvents _B_Cnl As System.Windows.Forms.Button
    Friend WithEvents _B_OK As System.Windows.Forms.Button
    Friend WithEvents _L01 As System.Windows.Forms.Label
    Friend WithEvents _L02 As System.Windows.Forms.Label
    Friend WithEvents _L03 As System.Windows.Forms.Label
    Friend WithEvents _TB_Title As System.Windows.Forms.TextBox
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormAdText))
        Me._B_Cnl = New System.Windows.Forms.Button()
        Me._B_OK = New System.Windows.Forms.Button()
        Me._L01 = New System.Windows.Forms.Label()
        Me._L02 = New System.Windows.Forms.Label()
        Me._TB_AddText = New System.Windows.Forms.TextBox()
        Me._TB_Title = New System.Windows.Forms.TextBox()
        Me._L03 = New System.Windows.Forms.Label()
        Me._B_Tab = New System.Windows.Forms.Button()
        Me._B_New = New System.Windows.Forms.Button()
        Me._TT = New System.Windows.Forms.ToolTip(Me.components)
        Me._B_Pass = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        '_B_Cnl
        '
        Me._B_Cnl.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._B_Cnl.Location = New System.Drawing.Point(364, 149)
        Me._B_Cnl.Name = "_B_Cnl"
        Me._B_Cnl.Size = New System.Drawing.Size(56, 22)
        Me._B_Cnl.TabIndex = 3
        Me._B_Cnl.Text = "Cancel"
        Me._B_Cnl.UseVisualStyleBackColor = True
        '
        '_B_OK
        '
        Me._B_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._B_OK.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._B_OK.ForeColor = System.Drawing.Color.Red
        Me._B_OK.Location = New System.Drawing.Point(302, 149)
        Me._B_OK.Name = "_B_OK"
        Me._B_OK.Size = New System.Drawing.Size(56, 22)
        Me._B_OK.TabIndex = 2
        Me._B_OK.Text = "OK"
        Me._B_OK.UseVisualStyleBackColor = True
        '
        '_L01
        '
        Me._L01.AutoSize = True
        Me._L01.Location = New System.Drawing.Point(23, 10)
        Me._L01.Name = "_L01"
        Me._L01.Size = New System.Drawing.Size(40, 12)
        Me._L01.TabIndex = 3
        Me._L01.Text = "タイトル"
        '
        '_L02
        '
        Me._L02.AutoSize = True
        Me._L02.Location = New System.Drawing.Point(1, 38)
        Me._L02.Name = "_L02"
        Me._L02.Size = New System.Drawing.Size(65, 12)
        Me._L02.TabIndex = 4
        Me._L02.Text = "送信文字列"
        '
        '_TB_AddText
        '
        Me._TB_AddText.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._TB_AddText.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._TB_AddText.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me._TB_AddText.Location = New System.Drawing.Point(67, 30)
        Me._TB_AddText.Multiline = True
        Me._TB_AddText.Name = "_TB_AddText"
        Me._TB_AddText.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me._TB_AddText.Size = New System.Drawing.Size(353, 113)
        Me._TB_AddText.TabIndex = 1
        '
        '_TB_Title
        '
        Me._TB_Title.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._TB_Title.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._TB_Title.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me._TB_Title.Location = New System.Drawing.Point(67, 3)
        Me._TB_Title.Name = "_TB_Title"
        Me._TB_Title.Size = New System.Drawing.Size(170, 26)
        Me._TB_Title.TabIndex = 0
        '
        '_L03
        '
        Me._L03.AutoSize = True
        Me._L03.ForeColor = System.Drawing.Color.Blue
        Me._L03.Location = New System.Drawing.Point(10, 155)
        Me._L03.Name = "_L03"
        Me._L03.Size = New System.Drawing.Size(53, 12)
        Me._L03.TabIndex = 5
        Me._L03.Text = "キーワード"
        '
        '_B_Tab
        '
        Me._B_Tab.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._B_Tab.ForeColor = System.Drawing.Color.Blue
        Me._B_Tab.Location = New System.Drawing.Point(125, 149)
        Me._B_Tab.Name = "_B_Tab"
        Me._B_Tab.Size = New System.Drawing.Size(56, 22)
        Me._B_Tab.TabIndex = 8
        Me._B_Tab.Text = "Tab"
        Me._B_Tab.UseVisualStyleBackColor = True
        '
        '_B_New
        '
        Me._B_New.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._B_New.ForeColor = System.Drawing.Color.Blue
        Me._B_New.Location = New System.Drawing.Point(69, 149)
        Me._B_New.Name = "_B_New"
        Me._B_New.Size = New System.Drawing.Size(56, 22)
        Me._B_New.TabIndex = 9
        Me._B_New.Text = "New"
        Me._TT.SetToolTip(Me._B_New, "テキストボックスクリア ")
        Me._B_New.UseVisualStyleBackColor = True
        '
        '_B_Pass
        '
        Me._B_Pass.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._B_Pass.ForeColor = System.Drawing.Color.Blue
        Me._B_Pass.Location = New System.Drawing.Point(181, 149)
        Me._B_Pass.Name = "_B_Pass"
        Me._B_Pass.Size = New System.Drawing.Size(56, 22)
        Me._B_Pass.TabIndex = 10
        Me._B_Pass.Text = "Pass"
        Me._TT.SetToolTip(Me._B_Pass, "パスワード")
        Me._B_Pass.UseVisualStyleBackColor = True
        '
        'FormAdText
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(423, 176)
        Me.ControlBox = False
        Me.Controls.Add(Me._B_Pass)
        Me.Controls.Add(Me._B_New)
        Me.Controls.Add(Me._B_Tab)
        Me.Controls.Add(Me._L03)
        Me.Controls.Add(Me._L02)
        Me.Controls.Add(Me._L01)
        Me.Controls.Add(Me._B_Cnl)
        Me.Controls.Add(Me._B_OK)
        Me.Controls.Add(Me._TB_AddText)
        Me.Controls.Add(Me._TB_Title)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormAdText"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "定型文編集"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents _TB_AddText As System.Windows.Forms.TextBox
    Friend WithEvents _B_Tab As System.Windows.Forms.Button
    Friend WithEvents _B_New As System.Windows.Forms.Button
    Friend WithEvents _TT As System.Windows.Forms.ToolTip
    Friend WithEvents _B_Pass As System.Windows.Forms.Button
End Class
