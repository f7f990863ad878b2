' Stand-in for the OzPB picture box library: it shows OzImageFile scaled to fit and reports
' OzImageSize. The other Oz* settings that the designers set are plain properties.
Public Class OzPB
    Inherits PictureBox

    Private Declare Function CloseHandleApi Lib "kernel32" Alias "CloseHandle" (ByVal hObject As IntPtr) As Boolean

    Private _ImageFile As String = ""

    Public Sub New()
        SizeMode = PictureBoxSizeMode.Zoom
    End Sub

    Public Shared Function CloseHandle(ByVal hObject As Integer) As Boolean
        Return CloseHandleApi(New IntPtr(hObject))
    End Function

    Public Property OzImageFile As String
        Get
            Return _ImageFile
        End Get
        Set(value As String)
            _ImageFile = value
            If Image IsNot Nothing Then Image.Dispose()
            Image = Nothing
            OzImageSize = Size.Empty
            If Not String.IsNullOrEmpty(value) AndAlso IO.File.Exists(value) Then
                ' Read through a copy so the file is not kept locked.
                Using _MS As New IO.MemoryStream(IO.File.ReadAllBytes(value)), _Img As Image = Image.FromStream(_MS)
                    Image = New Bitmap(_Img)
                End Using
                OzImageSize = Image.Size
            End If
        End Set
    End Property

    Public Property OzImageSize As Size
    Public Property OzAlignBottom As Boolean
    Public Property OzAlignHightCenter As Boolean
    Public Property OzAlignLeft As Boolean
    Public Property OzAlignRight As Boolean
    Public Property OzAlignTop As Boolean
    Public Property OzAlignWidthCenter As Boolean
    Public Property OzAllowClear As Boolean
    Public Property OzAllowCopyClipBoard As Boolean
    Public Property OzAllowKeyMove As Boolean
    Public Property OzAllowMenu As Boolean
    Public Property OzAllowOuterDrag As Boolean
    Public Property OzAllowPaste As Boolean
    Public Property OzAllowReset As Boolean
    Public Property OzAllowSelect As Boolean
    Public Property OzAllowWheel As Boolean
    Public Property OzAllowZip As Boolean
    Public Property OzAlpha As Single
    Public Property OzAspectRatio As Single
    Public Property OzCommentColor As Color
    Public Property OzCommentFont As Font
    Public Property OzCommentText As String
    Public Property OzCurrentScale As Single
    Public Property OzDisplayRectangle As Rectangle
    Public Property OzDotLine As Boolean
    Public Property OzDragOuter As Boolean
    Public Property OzEnableComment As Boolean
    Public Property OzEnableTooltip As Boolean
    Public Property OzFlipHorizontal As Boolean
    Public Property OzFlipVertical As Boolean
    Public Property OzGripHandleColor As Color
    Public Property OzInnerFit As Boolean
    Public Property OzMaximumHeight As Integer
    Public Property OzMaximumWidth As Integer
    Public Property OzMinimumHeight As Integer
    Public Property OzMinimumWidth As Integer
    Public Property OzNormalDrop As Boolean
    Public Property OzOuterFit As Boolean
    Public Property OzRotateLeft As Boolean
    Public Property OzRotateRight As Boolean
    Public Property OzSelectedRectangle As Rectangle
    Public Property OzSelectedRectangleColor As Color
    Public Property OzSelectedRectangleWidth As Integer
    Public Property OzSrcBitmap As Bitmap
End Class
