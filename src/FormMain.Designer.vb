Partial Class FormMain
  Inherits System.Windows.Forms.Form

  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing Then
      If components IsNot Nothing Then
        components.Dispose()
      End If
    End If
    MyBase.Dispose(disposing)
  End Sub

  Private components As System.ComponentModel.IContainer
  Friend WithEvents _CMS1 As System.Windows.Forms.ContextMenuStrip
  Friend WithEvents _CMS2 As System.Windows.Forms.ContextMenuStrip
  Friend WithEvents _TimChk As System.Windows.Forms.Timer
  Friend WithEvents _TimRingCall As System.Windows.Forms.Timer
  Friend WithEvents _NI As System.Windows.Forms.NotifyIcon

  <System.Diagnostics.DebuggerStepThrough()>
  Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMain))
    Me._NI = New System.Windows.Forms.NotifyIcon(Me.components)
    Me._CMS1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
    Me._CMS2 = New System.Windows.Forms.ContextMenuStrip(Me.components)
    Me._TimChk = New System.Windows.Forms.Timer(Me.components)
    Me._TimRingCall = New System.Windows.Forms.Timer(Me.components)
    Me.SuspendLayout()
    '
    '_NI
    '
    Me._NI.Icon = CType(resources.GetObject("_NI.Icon"), System.Drawing.Icon)
    Me._NI.Text = "TalmeTia"
    Me._NI.Visible = True
    '
    '_CMS1
    '
    Me._CMS1.Name = "_CMS1"
    Me._CMS1.Size = New System.Drawing.Size(61, 4)
    '
    '_CMS2
    '
    Me._CMS2.Name = "_CMS2"
    Me._CMS2.Size = New System.Drawing.Size(61, 4)
    '
    '_TimRingCall
    '
    Me._TimRingCall.Interval = 2000
    '
    'FormMain
    '
    Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
    Me.BackColor = System.Drawing.Color.Black
    Me.ClientSize = New System.Drawing.Size(1, 1)
    Me.ContextMenuStrip = Me._CMS1
    Me.ControlBox = False
    Me.ForeColor = System.Drawing.Color.Black
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.KeyPreview = True
    Me.MaximizeBox = False
    Me.Name = "FormMain"
    Me.Opacity = 0.01R
    Me.ShowIcon = False
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
    Me.ResumeLayout(False)

  End Sub
End Class
