''' <summary>
''' Tool strip menu item subclass whose constructor and private MeKeydown method are both empty.
''' </summary>
Public Class _ToolStripMenuItemEx
    Inherits ToolStripMenuItem

    Public Sub New()

    End Sub

    Private Sub MeKeydown(sender As Object, e As EventArgs)

    End Sub
End Class
