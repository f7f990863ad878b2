' Stand-in for the Windows Script Host object model (IWshRuntimeLibrary), which is COM and not on
' this machine. CreateShortcut reads the target path out of the .lnk file itself (Shell Link
' format: header, optional ID list, then LinkInfo with the local base path and common suffix).
Namespace Global.IWshRuntimeLibrary

    Public Interface IWshShortcut
        ReadOnly Property TargetPath As String
    End Interface

    Public Interface IWshShell3
        Function CreateShortcut(ByVal PathLink As String) As Object
    End Interface

    Public Interface WshShell
        Inherits IWshShell3
    End Interface

    Public Class WshShellClass
        Implements WshShell

        Public Function CreateShortcut(ByVal PathLink As String) As Object Implements IWshShell3.CreateShortcut
            Return New WshShortcut(PathLink)
        End Function
    End Class

    Friend Class WshShortcut
        Implements IWshShortcut

        Private ReadOnly _Target As String = ""

        Public Sub New(ByVal _Lnk As String)
            If Not IO.File.Exists(_Lnk) Then Exit Sub
            Dim _B As Byte() = IO.File.ReadAllBytes(_Lnk)
            If _B.Length < &H4C OrElse BitConverter.ToInt32(_B, 0) <> &H4C Then Exit Sub
            Dim _Flags As Integer = BitConverter.ToInt32(_B, &H14)
            Dim _Pos As Integer = &H4C
            If (_Flags And 1) <> 0 Then _Pos += 2 + BitConverter.ToUInt16(_B, _Pos)
            If (_Flags And 2) = 0 OrElse _Pos + 28 > _B.Length Then Exit Sub
            Dim _Base As Integer = BitConverter.ToInt32(_B, _Pos + 16)
            Dim _Suffix As Integer = BitConverter.ToInt32(_B, _Pos + 24)
            If _Base > 0 Then _Target = _ReadZ(_B, _Pos + _Base)
            If _Suffix > 0 Then _Target &= _ReadZ(_B, _Pos + _Suffix)
        End Sub

        Private Shared Function _ReadZ(ByVal _B As Byte(), ByVal _At As Integer) As String
            Dim _End As Integer = Array.IndexOf(_B, CByte(0), _At)
            If _End < 0 Then _End = _B.Length
            Return Text.Encoding.GetEncoding(932).GetString(_B, _At, _End - _At)
        End Function

        Public ReadOnly Property TargetPath As String Implements IWshShortcut.TargetPath
            Get
                Return _Target
            End Get
        End Property
    End Class

End Namespace
