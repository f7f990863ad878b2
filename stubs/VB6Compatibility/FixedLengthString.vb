' Stand-in for FixedLengthString of the VB6 compatibility library, which is not on this machine:
' a string buffer of a fixed length, filled with null characters.
Namespace Global.Microsoft.VisualBasic.Compatibility.VB6

    Public Class FixedLengthString
        Private ReadOnly _Len As Integer
        Private _Value As String

        Public Sub New(ByVal MaxChars As Integer)
            _Len = MaxChars
            _Value = New String(ChrW(0), MaxChars)
        End Sub

        ''' <summary>Always _Len characters: longer text is cut, shorter is padded with nulls.</summary>
        Public Property Value As String
            Get
                Return _Value
            End Get
            Set(value As String)
                If value Is Nothing Then value = ""
                If value.Length > _Len Then value = value.Substring(0, _Len)
                _Value = value.PadRight(_Len, ChrW(0))
            End Set
        End Property
    End Class

End Namespace
