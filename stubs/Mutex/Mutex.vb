' Stand-in for the named, machine-wide form of System.Threading.Mutex, which Mono keeps within one
' process, so a second start of the program would not see the first. It holds an exclusive lock
' (flock) on a file in the temp folder named after the mutex; the system drops the lock when the
' process ends. Only the members that Main calls.
Namespace Global.System.Threading

    Public Class Mutex
        Private Declare Function open Lib "libc" (ByVal path As String, ByVal flags As Integer, ByVal mode As Integer) As Integer
        Private Declare Function flock Lib "libc" (ByVal fd As Integer, ByVal operation As Integer) As Integer

        Private ReadOnly _Path As String
        Private _Fd As Integer = -1

        Public Sub New(ByVal initiallyOwned As Boolean, ByVal name As String)
            _Path = IO.Path.Combine(IO.Path.GetTempPath(), name & ".lock")
        End Sub

        ''' <summary>True when this process holds the lock; it never waits (every caller passes 0).</summary>
        Public Function WaitOne(ByVal millisecondsTimeout As Integer, ByVal exitContext As Boolean) As Boolean
            ' O_RDWR | O_CREAT, then LOCK_EX | LOCK_NB.
            If _Fd < 0 Then _Fd = open(_Path, 2 Or &H40, &O666)
            Return _Fd >= 0 AndAlso flock(_Fd, 2 Or 4) = 0
        End Function
    End Class

End Namespace
