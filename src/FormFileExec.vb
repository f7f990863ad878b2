''' <summary>
''' Created once in Module1 with the other forms; no job shows it, so it stays a plain form.
''' </summary>
Public Class FormFileExec
    Inherits System.Windows.Forms.Form
End Class
