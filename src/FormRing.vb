' Shows a spinning ring as a rotating progress indicator. A timer redraws twelve pie wedges into
' an off-screen bitmap at an advancing angle and invalidates the form, and the paint handler then
' copies that bitmap to the screen with BitBlt. The bitmap is recreated on every resize, and the
' timer runs only while the form is visible and both ring flags are set. Each tick also watches
' the cursor and calls the main form's _NewHook when it moves.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Drawing.Drawing2D

Partial Public Class FormRing
    'RotateProgressBar
    '
    '轉圈框

    Private _Deg As Integer
    ''' <summary>
    ''' Counts consecutive ticks in which the cursor moved while _HovPoint stayed the same; it is
    ''' reset after reaching two or when that condition fails.
    ''' </summary>
    Dim _ChkCnt As Integer

    ''' <summary>
    ''' Off-screen frame that the tick draws and the paint handler copies; the resize handler keeps
    ''' it at client size.
    ''' </summary>
    Dim _RingBMP As Bitmap
    Dim _PrvChkPoint As Point
    Dim _PrvHovPoint As Point

    ''' <summary>
    ''' Guards against overlap: the tick and paint handlers both return early while either flag is
    ''' set, so a half-drawn frame is never copied.
    ''' </summary>
    Dim _InRing As Boolean
    Dim _InPaint As Boolean

    Public Sub New()
        InitializeComponent()
        AddHandler Me.Load, AddressOf Me_Load
    End Sub

    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs)

        Try
            ' The ring gets its shape and brush before it is first shown.
            _MakeRing()

        Catch ex As Exception
            _LogOut(ex)
        End Try

    End Sub

    Private Sub Me_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged

        Try
            ' The timer only starts when both flags are set and the form has just become visible;
            ' in every other case it stops, so a hidden form does no drawing.
            If _RqRing AndAlso _RqRot Then
                If Me.Visible Then
                    _Tim_Rev.Start()
                Else
                    _Tim_Rev.Stop()
                End If
            Else
                _Tim_Rev.Stop()
            End If

        Catch ex As Exception
            _LogOut(ex)
        End Try

    End Sub

    Private Sub FormRing_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        Try
            If _RingBMP IsNot Nothing Then
                ' Disposing the old bitmap first frees its GDI memory; a zero width or height
                ' makes the constructor throw, and the exception is logged.
                _RingBMP.Dispose()
            End If

            _RingBMP = New Bitmap(Me.ClientSize.Width, Me.ClientSize.Height)

        Catch ex As Exception
            _LogOut(ex)
        End Try

    End Sub

    Private Sub Me_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint

        Try
            If (_RqRot = False) OrElse _InRing OrElse (_InPaint = True) Then
                Exit Sub
            End If
            _InPaint = True

            'transfer to screen
            Dim w As Integer = _RingBMP.Width, h As Integer = _RingBMP.Height
            Using PicGr As Graphics = Graphics.FromImage(_RingBMP)
                Dim HdcM As IntPtr = PicGr.GetHdc
                Dim HdcF As IntPtr = e.Graphics.GetHdc
                ' GetHbitmap makes a new GDI handle, so the old selection is restored and the
                ' handle is deleted before the DCs are released; otherwise every paint would leak
                ' a GDI object.
                Dim HBmp As IntPtr = _RingBMP.GetHbitmap
                Dim HBitOld As IntPtr = SelectObject(HdcM, HBmp)
                BitBlt(HdcF, 0, 0, w, h, HdcM, 0, 0, SRCCOPY)
                SelectObject(HdcM, HBitOld)
                DeleteObject(HBmp)
                PicGr.ReleaseHdc(HdcM)
                e.Graphics.ReleaseHdc(HdcF)
            End Using

            _InPaint = False

        Catch ex As Exception
            _InPaint = False
            _LogOut(ex)
        End Try

    End Sub

    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        Get
            Dim c As CreateParams = MyBase.CreateParams
            If Not Me.DesignMode Then
                ' The form is never activated by clicks, so focus stays with the window behind it;
                ' this is skipped in the designer.
                c.ExStyle = c.ExStyle Or WS_EX_NOACTIVATE
            End If
            Return c
        End Get
    End Property

    Protected Overrides ReadOnly Property ShowWithoutActivation() As Boolean
        Get
            Return True
        End Get
    End Property

    Private Sub _Tim_Rev_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _Tim_Rev.Tick

        Try
            If (_RqRot = False) OrElse _InRing OrElse (_InPaint = True) Then
                Exit Sub
            End If
            _InRing = True

            ' With _Deg 350 and _RotSpeed 15, the sum is 365 and Mod gives 5.
            _Deg += _RotSpeed
            _Deg = _Deg Mod 360

            Dim w As Integer = _RingBMP.Width, h As Integer = _RingBMP.Height
            Using PicGr As Graphics = Graphics.FromImage(_RingBMP)
                PicGr.Clear(_RingCol1)

                ' Twelve 15° wedges start 30° apart, leaving 15° gaps; with _Deg 5 they cover
                ' 5–20, 35–50, and so on up to 335–350.
                PicGr.FillPie(_RingBr, 0, 0, w, h, _Deg, 15)
                PicGr.FillPie(_RingBr, 0, 0, w, h, _Deg + 30, 15)
                PicGr.FillPie(_RingBr, 0, 0, w, h, _Deg + 60, 15)
                PicGr.FillPie(_RingBr, 0, 0, w, h, _Deg + 90, 15)
                PicGr.FillPie(_RingBr, 0, 0, w, h, _Deg + 120, 15)
                PicGr.FillPie(_RingBr, 0, 0, w, h, _Deg + 150, 15)
                PicGr.FillPie(_RingBr, 0, 0, w, h, _Deg + 180, 15)
                PicGr.FillPie(_RingBr, 0, 0, w, h, _Deg + 210, 15)
                PicGr.FillPie(_RingBr, 0, 0, w, h, _Deg + 240, 15)
                PicGr.FillPie(_RingBr, 0, 0, w, h, _Deg + 270, 15)
                PicGr.FillPie(_RingBr, 0, 0, w, h, _Deg + 300, 15)
                PicGr.FillPie(_RingBr, 0, 0, w, h, _Deg + 330, 15)

            End Using

            Me.Invalidate()

            'Detect move sign(win100516a)
            Dim CurPoint As Point = System.Windows.Forms.Cursor.Position
            ' Example: the cursor moves on two ticks in a row while _HovPoint is unchanged, so the
            ' count goes 1 then 2, _HovPoint catches up, _NewHook runs, and the count resets.
            If (CurPoint <> _PrvChkPoint) AndAlso (_HovPoint = _PrvHovPoint) Then
                _ChkCnt += 1
                If (_ChkCnt Mod 2) = 0 Then
                    _HovPoint = CurPoint
                    _FormMain._NewHook()
                    _ChkCnt = 0
                End If

            Else
                _ChkCnt = 0

            End If

            _PrvChkPoint = CurPoint
            _PrvHovPoint = _HovPoint

            _InRing = False

        Catch ex As Exception
            ' Clearing the flag here keeps one failed tick from blocking every later tick and
            ' paint.
            _InRing = False
            _LogOut(ex)
        End Try
    End Sub

End Class
