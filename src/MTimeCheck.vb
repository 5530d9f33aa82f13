Imports LicenceServer

''' <summary>
''' Licence checks against the licence server, and the state of the licence menu items.
''' </summary>
Module MTimeCheck
    ''' <summary>1 while the licence menu items are this add-in's, to be removed on disconnect.</summary>
    Public g_AddinMenuSW As Integer

    ''' <summary>
    ''' Asks the server for the licence. With ShowMessage a refusal is shown to the user;
    ''' without it the caller shows its own.
    ''' </summary>
    Public Function LicCheck(ByVal ShowMessage As Boolean) As Boolean
        Dim answer As String = ""
        LicCheck = LicenceClient.Request("ライセンスの取得", answer)
        If Not LicCheck And ShowMessage Then
            MsgBox(answer, MsgBoxStyle.Exclamation, "ＣＡＤ便利ツール")
        End If
    End Function

    ''' <summary>Shows the licence's remaining period.</summary>
    Public Sub Lkcheck()
        ShowRequest("残期間の表示")
    End Sub

    ''' <summary>Hands the licence back to the server.</summary>
    Public Sub Henkyaku()
        ShowRequest("ライセンスの返却")
    End Sub

    Private Sub ShowRequest(ByVal What As String)
        Dim answer As String = ""
        If LicenceClient.Request(What, answer) Then
            MsgBox(answer, MsgBoxStyle.Information, "ＣＡＤ便利ツール")
        Else
            MsgBox(answer, MsgBoxStyle.Exclamation, "ＣＡＤ便利ツール")
        End If
    End Sub
End Module
