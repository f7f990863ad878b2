<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormResume
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents _TT09 As System.Windows.Forms.ToolTip
    Friend WithEvents _L_Sub As System.Windows.Forms.Label
    Friend WithEvents _UD_Resume As OzUD.OzUD
    Friend WithEvents _L01 As System.Windows.Forms.Label
    Friend WithEvents _B_OK As System.Windows.Forms.Button
    Friend WithEvents _B_Cnl As System.Windows.Forms.Button

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormResume))
        Me._TT09 = New System.Windows.Forms.ToolTip(Me.components)
        Me._L_Sub = New System.Windows.Forms.Label()
        Me._UD_Resume = New OzUD.OzUD()
        Me._L01 = New System.Windows.Forms.Label()
        Me._B_OK = New System.Windows.Forms.Button()
        Me._B_Cnl = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        '_L_Sub
        '
        Me._L_Sub.AutoSize = True
        Me._L_Sub.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._L_Sub.Location = New System.Drawing.Point(0, 5)
        Me._L_Sub.Name = "_L_Sub"
        Me._L_Sub.Size = New System.Drawing.Size(0, 13)
        Me._L_Sub.TabIndex = 0
        '
        '_UD_Resume
        '
        Me._UD_Resume.AddButtonColor = System.Drawing.Color.Gainsboro
        Me._UD_Resume.AllowKeyInput = True
        Me._UD_Resume.AutoIncrement = True
        Me._UD_Resume.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me._UD_Resume.BackColor = System.Drawing.SystemColors.Window
        Me._UD_Resume.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._UD_Resume.CulletPositionOnEnter = OzUD.OzUD.ENumCulletPosOnEnter.Right
        Me._UD_Resume.DecimalPlaces = 0
        Me._UD_Resume.Font = New System.Drawing.Font("ＭＳ ゴシック", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._UD_Resume.ForeColor = System.Drawing.SystemColors.WindowText
        Me._UD_Resume.ImeMode = System.Windows.Forms.ImeMode.Off
        Me._UD_Resume.Increment = New Decimal(New Integer() {1, 0, 0, 0})
        Me._UD_Resume.InputType = OzUD.OzUD.EnumInputType.ReturnTime
        Me._UD_Resume.InsertMode = False
        Me._UD_Resume.IntDate = 20210508
        Me._UD_Resume.IntTime = 151104
        Me._UD_Resume.Location = New System.Drawing.Point(73, -1)
        Me._UD_Resume.Margin = New System.Windows.Forms.Padding(0)
        Me._UD_Resume.Maximum = New Decimal(New Integer() {999999, 0, 0, 0})
        Me._UD_Resume.Minimum = New Decimal(New Integer() {999999, 0, 0, -2147483648})
        Me._UD_Resume.Name = "_UD_Resume"
        Me._UD_Resume.PaddingZeroLength = 0
        Me._UD_Resume.Preset = New Decimal(New Integer() {0, 0, 0, 0})
        Me._UD_Resume.SelectionColor = System.Drawing.Color.RoyalBlue
        Me._UD_Resume.Size = New System.Drawing.Size(100, 25)
        Me._UD_Resume.SubButtonColor = System.Drawing.Color.Gray
        Me._UD_Resume.TabIndex = 1
        Me._UD_Resume.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._UD_Resume.ThousandsSeparator = False
        Me._UD_Resume.Value = New Decimal(New Integer() {-1607943872, 4705, 0, 393216})
        Me._UD_Resume.ValueOnEnter = OzUD.OzUD.ENumValueOnEnter.Og
        '
        '_L01
        '
        Me._L01.AutoSize = True
        Me._L01.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._L01.Location = New System.Drawing.Point(2, 4)
        Me._L01.Name = "_L01"
        Me._L01.Size = New System.Drawing.Size(67, 15)
        Me._L01.TabIndex = 2
        Me._L01.Text = "復帰時刻"
        '
        '_B_OK
        '
        Me._B_OK.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._B_OK.Location = New System.Drawing.Point(55, 28)
        Me._B_OK.Name = "_B_OK"
        Me._B_OK.Size = New System.Drawing.Size(56, 22)
        Me._B_OK.TabIndex = 3
        Me._B_OK.Text = "OK"
        Me._B_OK.UseVisualStyleBackColor = True
        '
        '_B_Cnl
        '
        Me._B_Cnl.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._B_Cnl.Location = New System.Drawing.Point(117, 28)
        Me._B_Cnl.Name = "_B_Cnl"
        Me._B_Cnl.Size = New System.Drawing.Size(56, 22)
        Me._B_Cnl.TabIndex = 4
        Me._B_Cnl.Text = "Cancel"
        Me._B_Cnl.UseVisualStyleBackColor = True
        '
        'FormResume
        '
        Me.AcceptButton = Me._B_OK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me._B_Cnl
        Me.ClientSize = New System.Drawing.Size(175, 53)
        Me.ControlBox = False
        Me.Controls.Add(Me._B_Cnl)
        Me.Controls.Add(Me._B_OK)
        Me.Controls.Add(Me._L01)
        Me.Controls.Add(Me._UD_Resume)
        Me.Controls.Add(Me._L_Sub)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FormResume"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "TalmeTia スリープ復帰時刻"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
