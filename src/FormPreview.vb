''' <summary>
''' A form that never takes focus when shown and, on load, drops top-level status and its taskbar
''' entry so it can sit inside another control.
''' </summary>
Public Class FormPreview
    Protected Overrides ReadOnly Property ShowWithoutActivation() As Boolean
        Get
            Return True
        End Get
    End Property
    Private Sub Me_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            Me.TopLevel = False
            Me.ShowInTaskbar = False

        Catch ex As Exception
            _LogOut(ex)
        End Try
    End Sub
End Class
