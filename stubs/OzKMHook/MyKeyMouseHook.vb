' Stand-in for the OzKMHook library, the global keyboard and mouse hook. No global hook exists
' here, so nothing is watched: an event is raised only when Send is called, as a test or a try
' does in place of the device.
Namespace Global.OzKMHook

    Public Class MyHookEventArgs
        Inherits EventArgs

        Public vkCode As Integer
        Public Point As Point
        Public Delta As Integer
        Public ProcessPath As String = ""
        Public IconPath As String = ""
        Public Handled As Boolean
    End Class

    Public Class MyKeyMouseHook
        Implements IDisposable

        Public Event KeyDown(ByVal sender As Object, ByVal e As MyHookEventArgs)
        Public Event KeyUp(ByVal sender As Object, ByVal e As MyHookEventArgs)
        Public Event LButtonDown(ByVal sender As Object, ByVal e As MyHookEventArgs)
        Public Event LButtonUp(ByVal sender As Object, ByVal e As MyHookEventArgs)
        Public Event RButtonDown(ByVal sender As Object, ByVal e As MyHookEventArgs)
        Public Event RButtonUp(ByVal sender As Object, ByVal e As MyHookEventArgs)
        Public Event MouseWheel(ByVal sender As Object, ByVal e As MyHookEventArgs)
        Public Event MouseMove(ByVal sender As Object, ByVal e As MyHookEventArgs)

        Public Property CheckMouse As Boolean = True
        Public Property MoveEvent As Boolean = True
        Private _Disposed As Boolean

        ''' <summary>
        ''' Hands one window message (WM_KEYDOWN, WM_LBUTTONDOWN, ... , &amp;H20A for the wheel) to
        ''' the handlers, as the hook would. Returns True when a handler swallowed it.
        ''' </summary>
        Public Function Send(ByVal _Msg As Integer, ByVal e As MyHookEventArgs) As Boolean
            If _Disposed Then Return False
            Select Case _Msg
                Case &H100 : RaiseEvent KeyDown(Me, e)
                Case &H101 : RaiseEvent KeyUp(Me, e)
                Case &H201 : If CheckMouse Then RaiseEvent LButtonDown(Me, e)
                Case &H202 : If CheckMouse Then RaiseEvent LButtonUp(Me, e)
                Case &H204 : If CheckMouse Then RaiseEvent RButtonDown(Me, e)
                Case &H205 : If CheckMouse Then RaiseEvent RButtonUp(Me, e)
                Case &H20A : If CheckMouse Then RaiseEvent MouseWheel(Me, e)
                Case &H200 : If CheckMouse AndAlso MoveEvent Then RaiseEvent MouseMove(Me, e)
            End Select
            Return e.Handled
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            _Disposed = True
        End Sub
    End Class

End Namespace
