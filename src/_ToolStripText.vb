''' <summary>
''' Hosts a read-only, borderless, multi-line text box in a tool strip item that previews text
''' files. Setting SrcFile clears the box. For extensions in the text list, it then fills the box
''' with the first 11 non-blank, trimmed lines, read with code page 932. OnMouse follows pointer
''' enter and leave, and callers may also set it.
''' </summary>
Public Class _ToolStripText : Inherits ToolStripControlHost

    Public Sub New()
        MyBase.New(New TextBox)

        Me.Padding = System.Windows.Forms.Padding.Empty
        Me.Margin = System.Windows.Forms.Padding.Empty

        TB.BackColor = Color.White
        TB.BorderStyle = System.Windows.Forms.BorderStyle.None
        TB.Cursor = System.Windows.Forms.Cursors.Arrow
        TB.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        TB.Multiline = True
        TB.Name = "TB"
        TB.ReadOnly = True
        TB.WordWrap = False
        TB.ScrollBars = System.Windows.Forms.ScrollBars.Horizontal
        TB.MaximumSize = New System.Drawing.Size(200, 200)
        TB.Width = 1000
        TB.Height = 200
        TB.Padding = System.Windows.Forms.Padding.Empty
        TB.Margin = System.Windows.Forms.Padding.Empty
    End Sub

    Public ReadOnly Property TB() As TextBox
        Get
            Return Me.Control
        End Get
    End Property

    Private Sub MeEnter(sender As Object, e As EventArgs) Handles Me.MouseEnter
        _OnMouse = True
    End Sub

    Private Sub MeLeave(sender As Object, e As EventArgs) Handles Me.MouseLeave
        _OnMouse = False
    End Sub

    Private _File As String
    Private _Ext As String

    Private _OnMouse As Boolean

    Public Property SrcFile As String
        Get
            Return _File
        End Get
        Set(value As String)
            ' Any exception, such as from a null path or an unreadable file, is caught and
            ' ignored, so the box keeps whatever lines were appended before the failure.
            Try
                Dim i As Integer = 0
                _File = value
                _Ext = IO.Path.GetExtension(_File).ToLower

                ' Clearing before the extension check means a non-text file leaves the box empty
                ' instead of showing the previous file.
                TB.Text = ""
                If Array.IndexOf(_TxtList, _Ext) > -1 Then
                    Using sr As New IO.StreamReader(_File, System.Text.Encoding.GetEncoding(932))
                        Dim str As String
                        While sr.Peek >= 0
                            str = Trim(sr.ReadLine())
                            If str = "" Then Continue While
                            i += 1
                            ' The counter reaches 12 on the twelfth non-blank line and exits
                            ' before that line is appended, so at most 11 lines appear, each
                            ' ending in CRLF.
                            If i > 11 Then Exit While

                            TB.Text &= str & vbCrLf
                        End While
                    End Using
                End If
            Catch ex As Exception
            End Try
        End Set
    End Property

    Public Property OnMouse As Boolean
        Get
            Return _OnMouse
        End Get
        Set(value As Boolean)
            _OnMouse = value
        End Set
    End Property
End Class
