''' <summary>
''' Hosts an OzPB box in a tool strip item and renders a chosen image file into the item's own
''' Image. Setting SrcFile loads the file into the box when its extension is in either extension
''' list, adjusts the box height, then draws the box into a bitmap that becomes the item image.
''' PicSize resizes both the item and the box and, if a file was already set, repeats that load at
''' the new size. OnMouse records whether the pointer is over the item; the enter and leave handlers
''' set it, and callers may also set it.
''' </summary>
Public Class _ToolStripPicture : Inherits ToolStripControlHost

    Public Sub New()
        MyBase.New(New OzPB)

        Me.Padding = System.Windows.Forms.Padding.Empty
        Me.Margin = System.Windows.Forms.Padding.Empty
        Me.BackColor = Color.Transparent

        ' Both dimensions default to 200 until PicSize is assigned; _Size stays empty until then,
        ' so PicSize reads back as a zero size.
        _Width = 200
        _Height = 200
        Me.Width = _Width
        Me.Height = _Height

        Me.OzPB.OzAllowMenu = False
        Me.OzPB.OzAllowSelect = False
        Me.OzPB.OzAllowWheel = False
        Me.OzPB.OzEnableComment = False
        Me.OzPB.OzEnableTooltip = False

        Me.OzPB.Width = _Width
        Me.OzPB.Height = _Height
        Me.OzPB.Padding = System.Windows.Forms.Padding.Empty
        Me.OzPB.Margin = System.Windows.Forms.Padding.Empty
    End Sub

    Public ReadOnly Property OzPB() As OzPB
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
    Private _Width As Integer
    Private _Height As Integer
    Private _Size As System.Drawing.Size

    Public Property PicSize() As Drawing.Size
        Get
            Return _Size
        End Get
        Set(value As Drawing.Size)
            ' The preview box takes the new size; a shown image is scaled to it again.
            _Size = value
            _Width = value.Width
            _Height = value.Height
            Me.Width = _Width
            Me.Height = _Height
            Me.OzPB.Width = _Width
            Me.OzPB.Height = _Height
            ' Assigning the stored path again re-runs the SrcFile setter, so the item image is
            ' redrawn at the new size.
            If _File IsNot Nothing Then SrcFile = _File
        End Set
    End Property

    Public Property SrcFile As String
        Get
            Return _File
        End Get
        Set(value As String)
            _File = value
            _Ext = IO.Path.GetExtension(_File).ToLower

            ' A file whose extension is in neither list leaves the box and the current item Image
            ' unchanged.
            If Array.IndexOf(_ExtList, _Ext) > -1 OrElse Array.IndexOf(_SPIExtList, _Ext) > -1 Then
                Me.OzPB.Visible = True
                Me.OzPB.OzImageFile = _File

                ' The box height follows the image's proportions. For example, an image 400 wide
                ' and 300 high with _Height 200 gives 300 * 200 / 400 = 150. A zero image width
                ' falls back to _Height, which avoids dividing by zero.
                If Me.OzPB.OzImageSize.Width <> 0 Then
                    Me.OzPB.Height = Me.OzPB.OzImageSize.Height * _Height / Me.OzPB.OzImageSize.Width
                Else
                    Me.OzPB.Height = _Height
                End If

                ' The clone becomes the item image, so disposing bmp afterwards leaves Image
                ' intact; the image it replaces is disposed.
                Dim bmp As New Bitmap(_Width, _Height)
                Dim _OldImage As Image = Me.Image
                Try
                    ' The bitmap is always _Width by _Height, whatever the box height, so a
                    ' shorter box leaves the lower part of the bitmap blank.
                    Me.OzPB.DrawToBitmap(bmp, New Rectangle(0, 0, bmp.Width, bmp.Height))
                    Me.Image = CType(bmp.Clone(), Bitmap)
                    If _OldImage IsNot Nothing Then _OldImage.Dispose()
                Finally
                    If bmp Is Nothing = False Then bmp.Dispose()
                End Try
            End If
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
