<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormOpt
    Inherits System.Windows.Forms.Form

    'Form はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormOpt))
        Me._B_Cnl = New System.Windows.Forms.Button()
        Me._B_OK = New System.Windows.Forms.Button()
        Me._ChkB_Comment = New System.Windows.Forms.CheckBox()
        Me._L01 = New System.Windows.Forms.Label()
        Me._TB_PreviewSize = New System.Windows.Forms.TextBox()
        Me._TT = New System.Windows.Forms.ToolTip(Me.components)
        Me._ChkB_Save = New System.Windows.Forms.CheckBox()
        Me._ChkB_Ring = New System.Windows.Forms.CheckBox()
        Me._ChkB_AutoSave = New System.Windows.Forms.CheckBox()
        Me._TB_ComLen = New System.Windows.Forms.TextBox()
        Me._TB_RingWidth = New System.Windows.Forms.TextBox()
        Me._B_RingCol1 = New System.Windows.Forms.Button()
        Me._B_RingCol2 = New System.Windows.Forms.Button()
        Me._ColDlg = New System.Windows.Forms.ColorDialog()
        Me._TB_RingSize = New System.Windows.Forms.TextBox()
        Me._L02 = New System.Windows.Forms.Label()
        Me._GB_Ring = New System.Windows.Forms.GroupBox()
        Me._TB_RotSpeed = New System.Windows.Forms.TextBox()
        Me._ChkB_Rot = New System.Windows.Forms.CheckBox()
        Me._TB_NoRing = New System.Windows.Forms.TextBox()
        Me._L03 = New System.Windows.Forms.Label()
        Me._ChkB_SendTxt = New System.Windows.Forms.CheckBox()
        Me._UD_Resume = New OzUD.OzUD()
        Me._L04 = New System.Windows.Forms.Label()
        Me._TB_NoList = New System.Windows.Forms.TextBox()
        Me._L_05 = New System.Windows.Forms.Label()
        Me._ChkB_UseSendKey = New System.Windows.Forms.CheckBox()
        Me._GB_Ring.SuspendLayout()
        Me.SuspendLayout()
        '
        '_B_Cnl
        '
        Me._B_Cnl.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._B_Cnl.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._B_Cnl.Location = New System.Drawing.Point(371, 211)
        Me._B_Cnl.Name = "_B_Cnl"
        Me._B_Cnl.Size = New System.Drawing.Size(50, 24)
        Me._B_Cnl.TabIndex = 41
        Me._B_Cnl.Text = "Cancel"
        '
        '_B_OK
        '
        Me._B_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._B_OK.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._B_OK.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._B_OK.ForeColor = System.Drawing.Color.Red
        Me._B_OK.Location = New System.Drawing.Point(320, 211)
        Me._B_OK.Name = "_B_OK"
        Me._B_OK.Size = New System.Drawing.Size(50, 24)
        Me._B_OK.TabIndex = 40
        Me._B_OK.Text = "OK"
        '
        '_ChkB_Comment
        '
        Me._ChkB_Comment.AutoSize = True
        Me._ChkB_Comment.Location = New System.Drawing.Point(6, 69)
        Me._ChkB_Comment.Name = "_ChkB_Comment"
        Me._ChkB_Comment.Size = New System.Drawing.Size(97, 16)
        Me._ChkB_Comment.TabIndex = 5
        Me._ChkB_Comment.Text = "コメント     長さ"
        '
        '_L01
        '
        Me._L01.AutoSize = True
        Me._L01.Location = New System.Drawing.Point(25, 92)
        Me._L01.Name = "_L01"
        Me._L01.Size = New System.Drawing.Size(78, 12)
        Me._L01.TabIndex = 6
        Me._L01.Text = "プレビューサイズ"
        '
        '_TB_PreviewSize
        '
        Me._TB_PreviewSize.Location = New System.Drawing.Point(103, 87)
        Me._TB_PreviewSize.Name = "_TB_PreviewSize"
        Me._TB_PreviewSize.Size = New System.Drawing.Size(28, 19)
        Me._TB_PreviewSize.TabIndex = 7
        Me._TB_PreviewSize.Text = "200"
        Me._TB_PreviewSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_ChkB_Save
        '
        Me._ChkB_Save.AutoSize = True
        Me._ChkB_Save.Checked = True
        Me._ChkB_Save.CheckState = System.Windows.Forms.CheckState.Checked
        Me._ChkB_Save.Location = New System.Drawing.Point(6, 4)
        Me._ChkB_Save.Name = "_ChkB_Save"
        Me._ChkB_Save.Size = New System.Drawing.Size(48, 16)
        Me._ChkB_Save.TabIndex = 1
        Me._ChkB_Save.Text = "保存"
        '
        '_ChkB_Ring
        '
        Me._ChkB_Ring.AutoSize = True
        Me._ChkB_Ring.ForeColor = System.Drawing.Color.Blue
        Me._ChkB_Ring.Location = New System.Drawing.Point(8, 14)
        Me._ChkB_Ring.Name = "_ChkB_Ring"
        Me._ChkB_Ring.Size = New System.Drawing.Size(96, 16)
        Me._ChkB_Ring.TabIndex = 1
        Me._ChkB_Ring.Text = "表示       太さ"
        '
        '_ChkB_AutoSave
        '
        Me._ChkB_AutoSave.AutoSize = True
        Me._ChkB_AutoSave.Checked = True
        Me._ChkB_AutoSave.CheckState = System.Windows.Forms.CheckState.Checked
        Me._ChkB_AutoSave.Location = New System.Drawing.Point(6, 20)
        Me._ChkB_AutoSave.Name = "_ChkB_AutoSave"
        Me._ChkB_AutoSave.Size = New System.Drawing.Size(72, 16)
        Me._ChkB_AutoSave.TabIndex = 2
        Me._ChkB_AutoSave.Text = "自動保存"
        '
        '_TB_ComLen
        '
        Me._TB_ComLen.Location = New System.Drawing.Point(103, 66)
        Me._TB_ComLen.Name = "_TB_ComLen"
        Me._TB_ComLen.Size = New System.Drawing.Size(28, 19)
        Me._TB_ComLen.TabIndex = 6
        Me._TB_ComLen.Text = "20"
        Me._TB_ComLen.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_TB_RingWidth
        '
        Me._TB_RingWidth.Enabled = False
        Me._TB_RingWidth.ForeColor = System.Drawing.Color.Blue
        Me._TB_RingWidth.Location = New System.Drawing.Point(105, 12)
        Me._TB_RingWidth.Name = "_TB_RingWidth"
        Me._TB_RingWidth.Size = New System.Drawing.Size(28, 19)
        Me._TB_RingWidth.TabIndex = 2
        Me._TB_RingWidth.Text = "3"
        Me._TB_RingWidth.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_B_RingCol1
        '
        Me._B_RingCol1.BackColor = System.Drawing.Color.Yellow
        Me._B_RingCol1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._B_RingCol1.Enabled = False
        Me._B_RingCol1.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._B_RingCol1.Location = New System.Drawing.Point(10, 72)
        Me._B_RingCol1.Name = "_B_RingCol1"
        Me._B_RingCol1.Size = New System.Drawing.Size(39, 18)
        Me._B_RingCol1.TabIndex = 6
        Me._B_RingCol1.Text = "色1"
        Me._B_RingCol1.UseVisualStyleBackColor = False
        '
        '_B_RingCol2
        '
        Me._B_RingCol2.BackColor = System.Drawing.Color.Red
        Me._B_RingCol2.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._B_RingCol2.Enabled = False
        Me._B_RingCol2.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._B_RingCol2.Location = New System.Drawing.Point(52, 71)
        Me._B_RingCol2.Name = "_B_RingCol2"
        Me._B_RingCol2.Size = New System.Drawing.Size(39, 18)
        Me._B_RingCol2.TabIndex = 7
        Me._B_RingCol2.Text = "色2"
        Me._B_RingCol2.UseVisualStyleBackColor = False
        '
        '_TB_RingSize
        '
        Me._TB_RingSize.Enabled = False
        Me._TB_RingSize.ForeColor = System.Drawing.Color.Blue
        Me._TB_RingSize.Location = New System.Drawing.Point(105, 31)
        Me._TB_RingSize.Name = "_TB_RingSize"
        Me._TB_RingSize.Size = New System.Drawing.Size(28, 19)
        Me._TB_RingSize.TabIndex = 3
        Me._TB_RingSize.Text = "200"
        Me._TB_RingSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_L02
        '
        Me._L02.AutoSize = True
        Me._L02.ForeColor = System.Drawing.Color.Blue
        Me._L02.Location = New System.Drawing.Point(69, 36)
        Me._L02.Name = "_L02"
        Me._L02.Size = New System.Drawing.Size(34, 12)
        Me._L02.TabIndex = 32
        Me._L02.Text = "大きさ"
        '
        '_GB_Ring
        '
        Me._GB_Ring.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._GB_Ring.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me._GB_Ring.Controls.Add(Me._TB_RotSpeed)
        Me._GB_Ring.Controls.Add(Me._B_RingCol2)
        Me._GB_Ring.Controls.Add(Me._TB_RingSize)
        Me._GB_Ring.Controls.Add(Me._TB_RingWidth)
        Me._GB_Ring.Controls.Add(Me._B_RingCol1)
        Me._GB_Ring.Controls.Add(Me._ChkB_Rot)
        Me._GB_Ring.Controls.Add(Me._L02)
        Me._GB_Ring.Controls.Add(Me._ChkB_Ring)
        Me._GB_Ring.Location = New System.Drawing.Point(6, 109)
        Me._GB_Ring.Name = "_GB_Ring"
        Me._GB_Ring.Size = New System.Drawing.Size(139, 95)
        Me._GB_Ring.TabIndex = 10
        Me._GB_Ring.TabStop = False
        Me._GB_Ring.Text = "リング"
        '
        '_TB_RotSpeed
        '
        Me._TB_RotSpeed.Enabled = False
        Me._TB_RotSpeed.ForeColor = System.Drawing.Color.Blue
        Me._TB_RotSpeed.Location = New System.Drawing.Point(106, 50)
        Me._TB_RotSpeed.Name = "_TB_RotSpeed"
        Me._TB_RotSpeed.Size = New System.Drawing.Size(28, 19)
        Me._TB_RotSpeed.TabIndex = 5
        Me._TB_RotSpeed.Text = "2"
        Me._TB_RotSpeed.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_ChkB_Rot
        '
        Me._ChkB_Rot.AutoSize = True
        Me._ChkB_Rot.Enabled = False
        Me._ChkB_Rot.ForeColor = System.Drawing.Color.Blue
        Me._ChkB_Rot.Location = New System.Drawing.Point(9, 52)
        Me._ChkB_Rot.Name = "_ChkB_Rot"
        Me._ChkB_Rot.Size = New System.Drawing.Size(96, 16)
        Me._ChkB_Rot.TabIndex = 4
        Me._ChkB_Rot.Text = "回転      速度"
        '
        '_TB_NoRing
        '
        Me._TB_NoRing.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._TB_NoRing.Location = New System.Drawing.Point(147, 19)
        Me._TB_NoRing.Multiline = True
        Me._TB_NoRing.Name = "_TB_NoRing"
        Me._TB_NoRing.Size = New System.Drawing.Size(134, 186)
        Me._TB_NoRing.TabIndex = 20
        '
        '_L03
        '
        Me._L03.AutoSize = True
        Me._L03.Location = New System.Drawing.Point(150, 4)
        Me._L03.Name = "_L03"
        Me._L03.Size = New System.Drawing.Size(103, 12)
        Me._L03.TabIndex = 35
        Me._L03.Text = "リング非表示プロセス"
        '
        '_ChkB_SendTxt
        '
        Me._ChkB_SendTxt.AutoSize = True
        Me._ChkB_SendTxt.Location = New System.Drawing.Point(6, 36)
        Me._ChkB_SendTxt.Name = "_ChkB_SendTxt"
        Me._ChkB_SendTxt.Size = New System.Drawing.Size(60, 16)
        Me._ChkB_SendTxt.TabIndex = 3
        Me._ChkB_SendTxt.Text = "定型文"
        '
        '_UD_Resume
        '
        Me._UD_Resume.AddButtonColor = System.Drawing.Color.Gainsboro
        Me._UD_Resume.AllowKeyInput = True
        Me._UD_Resume.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._UD_Resume.AutoIncrement = True
        Me._UD_Resume.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me._UD_Resume.BackColor = System.Drawing.SystemColors.Window
        Me._UD_Resume.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._UD_Resume.CulletPositionOnEnter = OzUD.OzUD.ENumCulletPosOnEnter.成り行き
        Me._UD_Resume.DecimalPlaces = 0
        Me._UD_Resume.Font = New System.Drawing.Font("ＭＳ ゴシック", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._UD_Resume.ForeColor = System.Drawing.SystemColors.WindowText
        Me._UD_Resume.ImeMode = System.Windows.Forms.ImeMode.Off
        Me._UD_Resume.Increment = New Decimal(New Integer() {1, 0, 0, 0})
        Me._UD_Resume.InputType = OzUD.OzUD.EnumInputType.時刻6
        Me._UD_Resume.InsertMode = False
        Me._UD_Resume.IntDate = CType(20210508, Long)
        Me._UD_Resume.IntTime = CType(151104, Long)
        Me._UD_Resume.Location = New System.Drawing.Point(61, 209)
        Me._UD_Resume.Margin = New System.Windows.Forms.Padding(0)
        Me._UD_Resume.Maximum = New Decimal(New Integer() {999999, 0, 0, 0})
        Me._UD_Resume.Minimum = New Decimal(New Integer() {999999, 0, 0, -2147483648})
        Me._UD_Resume.Name = "_UD_Resume"
        Me._UD_Resume.PaddingZeroLength = 0
        Me._UD_Resume.Preset = New Decimal(New Integer() {0, 0, 0, 0})
        Me._UD_Resume.SelectionColor = System.Drawing.Color.RoyalBlue
        Me._UD_Resume.Size = New System.Drawing.Size(100, 25)
        Me._UD_Resume.SubButtonColor = System.Drawing.Color.Gray
        Me._UD_Resume.TabIndex = 30
        Me._UD_Resume.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._UD_Resume.ThousandsSeparator = False
        Me._UD_Resume.Value = New Decimal(New Integer() {-1607943872, 4705, 0, 393216})
        Me._UD_Resume.ValueOnEnter = OzUD.OzUD.ENumValueOnEnter.On入力制御
        '
        '_L04
        '
        Me._L04.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._L04.AutoSize = True
        Me._L04.Location = New System.Drawing.Point(6, 216)
        Me._L04.Name = "_L04"
        Me._L04.Size = New System.Drawing.Size(53, 12)
        Me._L04.TabIndex = 37
        Me._L04.Text = "復帰時刻"
        '
        '_TB_NoList
        '
        Me._TB_NoList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._TB_NoList.Location = New System.Drawing.Point(285, 19)
        Me._TB_NoList.Multiline = True
        Me._TB_NoList.Name = "_TB_NoList"
        Me._TB_NoList.Size = New System.Drawing.Size(134, 186)
        Me._TB_NoList.TabIndex = 21
        '
        '_L_05
        '
        Me._L_05.AutoSize = True
        Me._L_05.Location = New System.Drawing.Point(288, 4)
        Me._L_05.Name = "_L_05"
        Me._L_05.Size = New System.Drawing.Size(127, 12)
        Me._L_05.TabIndex = 39
        Me._L_05.Text = "タスクリスト非表示プロセス"
        '
        '_ChkB_UseSendKey
        '
        Me._ChkB_UseSendKey.AutoSize = True
        Me._ChkB_UseSendKey.Enabled = False
        Me._ChkB_UseSendKey.Location = New System.Drawing.Point(6, 52)
        Me._ChkB_UseSendKey.Name = "_ChkB_UseSendKey"
        Me._ChkB_UseSendKey.Size = New System.Drawing.Size(96, 16)
        Me._ChkB_UseSendKey.TabIndex = 4
        Me._ChkB_UseSendKey.Text = "SendKeyを使う"
        Me._TT.SetToolTip(Me._ChkB_UseSendKey, "文字列の送信にSendKeyを使います､そうでない場合はクリップボードを使います")
        '
        'FormOpt
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.AutoSize = True
        Me.CancelButton = Me._B_Cnl
        Me.ClientSize = New System.Drawing.Size(423, 236)
        Me.ControlBox = False
        Me.Controls.Add(Me._ChkB_UseSendKey)
        Me.Controls.Add(Me._TB_NoList)
        Me.Controls.Add(Me._L04)
        Me.Controls.Add(Me._UD_Resume)
        Me.Controls.Add(Me._ChkB_SendTxt)
        Me.Controls.Add(Me._TB_NoRing)
        Me.Controls.Add(Me._TB_ComLen)
        Me.Controls.Add(Me._ChkB_AutoSave)
        Me.Controls.Add(Me._ChkB_Save)
        Me.Controls.Add(Me._TB_PreviewSize)
        Me.Controls.Add(Me._B_Cnl)
        Me.Controls.Add(Me._B_OK)
        Me.Controls.Add(Me._GB_Ring)
        Me.Controls.Add(Me._ChkB_Comment)
        Me.Controls.Add(Me._L01)
        Me.Controls.Add(Me._L03)
        Me.Controls.Add(Me._L_05)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormOpt"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "TalmeTia 設定"
        Me.TopMost = True
        Me._GB_Ring.ResumeLayout(False)
        Me._GB_Ring.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents _B_Cnl As System.Windows.Forms.Button
    Friend WithEvents _B_OK As System.Windows.Forms.Button
    Friend WithEvents _ChkB_Comment As System.Windows.Forms.CheckBox
    Friend WithEvents _L01 As System.Windows.Forms.Label
    Friend WithEvents _TB_PreviewSize As System.Windows.Forms.TextBox
    Friend WithEvents _ChkB_Save As System.Windows.Forms.CheckBox
    Friend WithEvents _ChkB_Ring As System.Windows.Forms.CheckBox
    Friend WithEvents _ChkB_AutoSave As System.Windows.Forms.CheckBox
    Friend WithEvents _TB_ComLen As System.Windows.Forms.TextBox
    Friend WithEvents _TB_RingWidth As System.Windows.Forms.TextBox
    Friend WithEvents _B_RingCol1 As System.Windows.Forms.Button
    Friend WithEvents _B_RingCol2 As System.Windows.Forms.Button
    Friend WithEvents _ColDlg As System.Windows.Forms.ColorDialog
    Friend WithEvents _TB_RingSize As System.Windows.Forms.TextBox
    Friend WithEvents _L02 As System.Windows.Forms.Label
    Friend WithEvents _GB_Ring As System.Windows.Forms.GroupBox
    Friend WithEvents _TB_RotSpeed As System.Windows.Forms.TextBox
    Friend WithEvents _ChkB_Rot As System.Windows.Forms.CheckBox
    Friend WithEvents _TB_NoRing As System.Windows.Forms.TextBox
    Friend WithEvents _L03 As System.Windows.Forms.Label
    Friend WithEvents _ChkB_SendTxt As System.Windows.Forms.CheckBox
    Friend WithEvents _UD_Resume As OzUD.OzUD
    Friend WithEvents _L04 As System.Windows.Forms.Label
    Friend WithEvents _TB_NoList As System.Windows.Forms.TextBox
    Friend WithEvents _L_05 As System.Windows.Forms.Label
    Friend WithEvents _ChkB_UseSendKey As System.Windows.Forms.CheckBox
    Friend WithEvents _TT As System.Windows.Forms.ToolTip
End Class
