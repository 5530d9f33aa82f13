' Stand-in for the licence server, which can't be had here: it refuses every request, and nothing
' makes it grant one.

Namespace LicenceServer
    Public Module LicenceClient
        ''' <summary>
        ''' Asks the server for the request; answer receives what it says. Returns whether the
        ''' request was granted.
        ''' </summary>
        Public Function Request(ByVal What As String, ByRef Answer As String) As Boolean
            Answer = "ライセンスサーバーに接続できないため、" & What & "ができません。"
            Return False
        End Function
    End Module
End Namespace
