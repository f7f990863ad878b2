''' <summary>
''' Delegate and event-argument pair that carry a clipboard text string, fixed at construction, to
''' handlers.
''' </summary>
Public Delegate Sub cbEventHandler(sender As Object, ev As ClipboardEventArgs)

Public Class ClipboardEventArgs
    Inherits EventArgs

    Private m_text As String
    Public ReadOnly Property Text() As String
        Get
            Return m_text
        End Get
    End Property

    Public Sub New(ByVal str As String)
        m_text = str
    End Sub
End Class
