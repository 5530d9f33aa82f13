Imports FenleLix
Imports Microsoft.Win32
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

''' <summary>
''' The tests share fixed registry keys under CurrentUser and LocalMachine. xUnit builds a new
''' instance for each test and disposes it afterwards, so every test starts and ends with those keys
''' removed.
''' </summary>
Public Class AddinTests
    Implements IDisposable

    Private Const CkitKey As String = "Software\CKIT"
    ''' <summary>
    ''' The add-in and startup keys are named from SwAddin's GUID, so they follow the class whatever
    ''' GUID it carries; the add-in key sits under LocalMachine and the startup key under
    ''' CurrentUser.
    ''' </summary>
    Private Shared ReadOnly AddinKey As String = "SOFTWARE\SolidWorks\Addins\{" & GetType(SwAddin).GUID.ToString() & "}"
    Private Shared ReadOnly StartupKey As String = "Software\SolidWorks\AddInsStartup\{" & GetType(SwAddin).GUID.ToString() & "}"

    Public Sub New()
        ' Clearing in the constructor as well removes keys left by an earlier run that stopped
        ' before its Dispose.
        Dispose()
    End Sub

    ''' <summary>Removes what the add-in writes to the registry.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' With False as the second argument, a missing key raises nothing, so cleanup works
        ' whether or not the test wrote it. The whole CKIT tree goes, including the time value
        ' that a version refusal records.
        Registry.CurrentUser.DeleteSubKeyTree(CkitKey, False)
        Registry.LocalMachine.DeleteSubKey(AddinKey, False)
        Registry.CurrentUser.DeleteSubKey(StartupKey, False)
    End Sub

    <Fact>
    Public Sub RegisterWritesTheAddinKeys()
        SwAddin.RegisterFunction(GetType(SwAddin))
        Using key As RegistryKey = Registry.LocalMachine.OpenSubKey(AddinKey)
            Assert.Equal(0, key.GetValue(Nothing))
            Assert.Equal("SolidWorksアセンブリ構成部品並べ替えツール", key.GetValue("Description"))
            Assert.Equal("FenleLix", key.GetValue("Title"))
        End Using
        Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(StartupKey)
            Assert.Equal(1, key.GetValue(Nothing))
        End Using
    End Sub

    <Fact>
    Public Sub UnregisterDeletesTheKeysAndReportsMissingOnes()
        SwAddin.RegisterFunction(GetType(SwAddin))
        ' The first unregister finds both keys and shows nothing. The second finds them gone and
        ' must show exactly one box. Closing formats boxes as "caption: text", so the leading ": "
        ' means that box has an empty caption.
        Assert.Empty(Closing(Sub() SwAddin.UnregisterFunction(GetType(SwAddin))))
        Assert.Null(Registry.LocalMachine.OpenSubKey(AddinKey))
        Assert.Null(Registry.CurrentUser.OpenSubKey(StartupKey))
        Assert.StartsWith(": There was a problem unregistering this dll: ", Assert.Single(Closing(Sub() SwAddin.UnregisterFunction(GetType(SwAddin)))))
    End Sub

    ''' <summary>
    ''' 29.0.0 and 33.0.0 lie outside 30 to 32 and are refused on the version alone, which records
    ''' value 99. 30.0.0 and 32.9.0 pass that check and fail only because LicenceClient.Request
    ''' refuses every request, so nothing is recorded.
    ''' </summary>
    <Theory>
    <InlineData("29.0.0", "対応版です。" & vbCr & vbCr & "未対応バージョンのため、組込を中止します。", True)>
    <InlineData("33.0.0", "SolidWorks2025は、未対応バージョンのため、組込を中止します。", True)>
    <InlineData("30.0.0", "ライセンスの取得ができません。", False)>
    <InlineData("32.9.0", "ライセンスの取得ができません。", False)>
    Public Sub ConnectTakesOnlyVersions30To32AndALicence(ByVal revision As String, ByVal message As String, ByVal recorded As Boolean)
        Dim addin As New SwAddin()
        Dim shown As List(Of String) = Closing(Sub() Assert.False(addin.ConnectToSW(New SldWorks(revision), 1)))
        Assert.StartsWith("ＣＡＤ便利ツール: ", Assert.Single(shown))
        Assert.EndsWith(message, shown(0))
        ' A version refusal records its time.
        Assert.Equal(recorded, Registry.CurrentUser.OpenSubKey(CkitKey & "\BTKIT0010100SWCK2010")?.GetValue("99") IsNot Nothing)
    End Sub

    <Theory>
    <InlineData(5, 0)>
    <InlineData(60, 1)>
    Public Sub AVersionRefusalIsShownOncePer30Seconds(ByVal secondsAgo As Integer, ByVal messages As Integer)
        ' Value 99 is set to a time secondsAgo in the past. At 5 seconds it is inside the
        ' 30-second window, so the refusal is silent and no box is shown. At 60 seconds it is
        ' outside, so one box appears.
        Registry.CurrentUser.CreateSubKey(CkitKey & "\BTKIT0010100SWCK2010").SetValue("99", Format(Now.AddSeconds(-secondsAgo), "yyyy'/'MM'/'dd HH':'mm':'ss"))
        Dim addin As New SwAddin()
        Assert.Equal(messages, Closing(Sub() Assert.False(addin.ConnectToSW(New SldWorks("29.0.0"), 1))).Count)
    End Sub

    <Fact>
    Public Sub DisconnectRemovesTheSortItemAndReleasesSolidWorks()
        Dim sw As New SldWorks("31.1.0")
        Dim addin As New SwAddin()
        ' The connect fails on the licence and shows one box, which Closing dismisses; its result
        ' is not what this test checks.
        Closing(Sub() addin.ConnectToSW(sw, 1))
        ' The items as the host holds them once ConnectToSW has added them.
        sw.AddMenuItem4(swDocumentTypes_e.swDocASSEMBLY, 1, "アセンブリ構成部品並べ替え@ﾕｰﾃｨﾘﾃｨ", 0, "SWSortComp", "", "", "")
        sw.AddMenuItem3(swDocumentTypes_e.swDocNONE, 1, "ライセンス返却@ｺﾚｸｼｮﾝｷｯﾄ", -1, "PririmexLHenkyaku", "", "", "")
        Assert.True(addin.DisconnectFromSW())
        Assert.Empty(sw.Frame.GetSubMenus(swDocumentTypes_e.swDocASSEMBLY, "ﾕｰﾃｨﾘﾃｨ"))
        ' Without a licence g_AddinMenuSW stays 0: the licence items are not this add-in's.
        Assert.Equal({"ライセンス返却"}, sw.Frame.GetSubMenus(swDocumentTypes_e.swDocNONE, "ｺﾚｸｼｮﾝｷｯﾄ"))
        ' Once disconnected, the add-in holds no reference to the host.
        Assert.Null(addin.SwApp)
    End Sub

    <Fact>
    Public Sub LicenceItemsShowTheServersRefusal()
        ' Both handlers pass the server's answer straight to a box. Since every request is
        ' refused, each shows one box with the request's name inside the refusal text.
        Dim addin As New SwAddin()
        Assert.Equal({"ＣＡＤ便利ツール: ライセンスサーバーに接続できないため、残期間の表示ができません。"}, Closing(AddressOf addin.PririmexLkcheck))
        Assert.Equal({"ＣＡＤ便利ツール: ライセンスサーバーに接続できないため、ライセンスの返却ができません。"}, Closing(AddressOf addin.PririmexLHenkyaku))
    End Sub
End Class
