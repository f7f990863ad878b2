<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormPreview
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents _CMS As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents _MI_Close As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _TB As System.Windows.Forms.TextBox
    Friend WithEvents _PB As OzPB

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormPreview))
        Me._CMS = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me._MI_Close = New System.Windows.Forms.ToolStripMenuItem()
        Me._PB = New OzPB()
        Me._TB = New System.Windows.Forms.TextBox()
        Me._CMS.SuspendLayout()
        CType(Me._PB, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_CMS
        '
        Me._CMS.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._MI_Close})
        Me._CMS.Name = "_CMS"
        Me._CMS.Size = New System.Drawing.Size(141, 26)
        '
        '_MI_Close
        '
        Me._MI_Close.Name = "_MI_Close"
        Me._MI_Close.Size = New System.Drawing.Size(140, 22)
        Me._MI_Close.Text = "ﾌﾟﾚﾋﾞｭｰ閉じる"
        '
        '_PB
        '
        Me._PB.AllowDrop = True
        Me._PB.BackColor = System.Drawing.Color.Black
        Me._PB.Cursor = System.Windows.Forms.Cursors.Arrow
        Me._PB.Dock = System.Windows.Forms.DockStyle.Fill
        Me._PB.Location = New System.Drawing.Point(0, 0)
        Me._PB.Margin = New System.Windows.Forms.Padding(0)
        Me._PB.Name = "_PB"
        Me._PB.OzAlignBottom = False
        Me._PB.OzAlignHightCenter = True
        Me._PB.OzAlignLeft = False
        Me._PB.OzAlignRight = False
        Me._PB.OzAlignTop = False
        Me._PB.OzAlignWidthCenter = True
        Me._PB.OzAllowClear = False
        Me._PB.OzAllowCopyClipBoard = False
        Me._PB.OzAllowKeyMove = False
        Me._PB.OzAllowMenu = False
        Me._PB.OzAllowOuterDrag = False
        Me._PB.OzAllowPaste = False
        Me._PB.OzAllowReset = False
        Me._PB.OzAllowSelect = False
        Me._PB.OzAllowWheel = False
        Me._PB.OzAllowZip = True
        Me._PB.OzAlpha = 1.0!
        Me._PB.OzAspectRatio = 0.0!
        Me._PB.OzCommentColor = System.Drawing.Color.Black
        Me._PB.OzCommentFont = New System.Drawing.Font("MS UI Gothic", 9.0!)
        Me._PB.OzCommentText = ""
        Me._PB.OzCurrentScale = 1.0!
        Me._PB.OzDisplayRectangle = New System.Drawing.Rectangle(0, 0, 100, 50)
        Me._PB.OzDotLine = True
        Me._PB.OzDragOuter = False
        Me._PB.OzEnableComment = False
        Me._PB.OzEnableTooltip = False
        Me._PB.OzFlipHorizontal = False
        Me._PB.OzFlipVertical = False
        Me._PB.OzGripHandleColor = System.Drawing.Color.Red
        Me._PB.OzImageFile = ""
        Me._PB.OzInnerFit = False
        Me._PB.OzMaximumHeight = 0
        Me._PB.OzMaximumWidth = 0
        Me._PB.OzMinimumHeight = 0
        Me._PB.OzMinimumWidth = 0
        Me._PB.OzNormalDrop = True
        Me._PB.OzOuterFit = True
        Me._PB.OzRotateLeft = False
        Me._PB.OzRotateRight = False
        Me._PB.OzSelectedRectangle = New System.Drawing.Rectangle(0, 0, 0, 0)
        Me._PB.OzSelectedRectangleColor = System.Drawing.Color.Yellow
        Me._PB.OzSelectedRectangleWidth = 1
        Me._PB.OzSrcBitmap = Nothing
        Me._PB.Size = New System.Drawing.Size(202, 202)
        Me._PB.TabIndex = 1
        Me._PB.TabStop = False
        '
        '_TB
        '
        Me._TB.BackColor = System.Drawing.Color.White
        Me._TB.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me._TB.Cursor = System.Windows.Forms.Cursors.Arrow
        Me._TB.Dock = System.Windows.Forms.DockStyle.Fill
        Me._TB.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._TB.Location = New System.Drawing.Point(0, 0)
        Me._TB.Multiline = True
        Me._TB.Name = "_TB"
        Me._TB.ReadOnly = True
        Me._TB.Size = New System.Drawing.Size(202, 202)
        Me._TB.TabIndex = 2
        Me._TB.Visible = False
        '
        'FormPreview
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(202, 202)
        Me.ControlBox = False
        Me.Controls.Add(Me._TB)
        Me.Controls.Add(Me._PB)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MinimizeBox = False
        Me.Name = "FormPreview"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me._CMS.ResumeLayout(False)
        CType(Me._PB, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
