' Stand-in for the OzSPI Susie plug-in loader. Susie plug-ins are Windows DLLs, so none is
' loaded here and no extension is served.
Namespace Global.OzSPI

    Public Class OzSpi
        Private ReadOnly _Types As New List(Of String)

        Public Sub New(ByVal _Folder As String)
        End Sub

        ''' <summary>The extensions of the loaded plug-ins: none here.</summary>
        Public ReadOnly Property CorrespondingType As String()
            Get
                Return _Types.ToArray
            End Get
        End Property
    End Class

End Namespace
