' Registers, loads and runs a SolidWorks add-in that offers an assembly component reordering
' command. COM registration writes the add-in's registry keys. On load, ConnectToSW checks the
' host's major revision and a licence, then adds the assembly menu item and, unless another tool
' already supplies them, two licence menu items. DisconnectFromSW removes the same items using the
' global g_AddinMenuSW set during connect, so both methods must agree on that flag. SWSortComp
' requires the active document to be saved before it opens SortCompDlg, which receives the
' application through SwApp.
Imports System
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swpublished
Imports SolidWorksTools
Imports SolidWorksTools.File
Imports Microsoft.Win32

#Region "Add-in Description Attributes"
''' <summary>
''' RegisterFunction reads Title, Description and LoadAtStartup from this attribute and writes them
''' to the registry, so editing them changes what registration records.
''' </summary>
<GuidAttribute("9addeb67-305d-4bdd-ba7a-3c796d908efc"), ComVisibleAttribute(True), SwAddinAttribute(Description:="SolidWorksアセンブリ構成部品並べ替えツール", Title:="FenleLix", LoadAtStartup:=True)> _
Public Class SwAddin
	Implements SolidWorks.Interop.swpublished.SwAddin
#End Region

#Region "Local Variables"
	''' <summary>
	''' Set in ConnectToSW and released and cleared in DisconnectFromSW; SWSortComp and SwApp rely
	''' on it being set between those two calls.
	''' </summary>
	Private WithEvents iSwApp As SldWorks
	Private addinID As Integer
#End Region

	''' <summary>
	''' Name of the registry value under the tool's HKCU key that ConnectToSW fills with the menu
	''' caption and the DLL path, separated by a comma.
	''' </summary>
	Private Const regName As String = "34"

#Region "COM Register Functions"
	<ComRegisterFunctionAttribute()> _
	Public Shared Sub RegisterFunction(ByVal t As System.Type)

		Dim SWattr As SwAddinAttribute = Nothing, Attributes() As System.Object

		' If the attribute is missing, SWattr stays Nothing and its first use below raises
		' NullReferenceException, which the first Catch handles.
		Attributes = System.Attribute.GetCustomAttributes(GetType(SwAddin), GetType(SwAddinAttribute))
		If Attributes.Length > 0 Then
			SWattr = CType(Attributes(0), SwAddinAttribute)
		End If

		Try
			Dim KeyName As String
			Dim rk As Microsoft.Win32.RegistryKey
			Dim rk2 As Microsoft.Win32.RegistryKey

			rk = Microsoft.Win32.Registry.LocalMachine
			rk2 = Microsoft.Win32.Registry.CurrentUser

			KeyName = "SOFTWARE\SolidWorks\Addins\{" + t.GUID.ToString() + "}"
			Dim addinkey As Microsoft.Win32.RegistryKey = rk.CreateSubKey(KeyName)
			' Sets the default value 0 under the machine-wide key; Description and Title come from
			' the class attribute.
			addinkey.SetValue(Nothing, 0)
			addinkey.SetValue("Description", SWattr.Description)
			addinkey.SetValue("Title", SWattr.Title)

			KeyName = "Software\SolidWorks\AddInsStartup\{" + t.GUID.ToString() + "}"
			addinkey = rk2.CreateSubKey(KeyName)
			' The per-user startup key stores LoadAtStartup as a DWORD default value.
			addinkey.SetValue(Nothing, SWattr.LoadAtStartup, RegistryValueKind.DWord)

		Catch e As System.NullReferenceException
			Console.WriteLine("There was a problem registering this dll: SWattr is null.\n " & e.Message)
			System.Windows.Forms.MessageBox.Show("There was a problem registering this dll: SWattr is null.\n" & e.Message)
		Catch e As System.Exception
			Console.WriteLine("There was a problem registering this dll: " & e.Message)
			System.Windows.Forms.MessageBox.Show("There was a problem registering this dll: " & e.Message)
		End Try
	End Sub

	<ComUnregisterFunctionAttribute()> _
	Public Shared Sub UnregisterFunction(ByVal t As System.Type)
		Try
			Dim rk As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine
			Dim rk2 As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser
			Dim KeyName As String = "SOFTWARE\SolidWorks\Addins\{" + t.GUID.ToString() + "}"
			' DeleteSubKey throws when the key is absent; that goes to the general Catch, and the
			' HKCU key below is then left in place.
			rk.DeleteSubKey(KeyName)

			KeyName = "Software\SolidWorks\AddInsStartup\{" + t.GUID.ToString() + "}"
			rk2.DeleteSubKey(KeyName)
		Catch e As System.NullReferenceException
			Console.WriteLine("There was a problem unregistering this dll: SWattr is null.\n " & e.Message)
			System.Windows.Forms.MessageBox.Show("There was a problem unregistering this dll: SWattr is null.\n" & e.Message)
		Catch e As System.Exception
			Console.WriteLine("There was a problem unregistering this dll: " & e.Message)
			System.Windows.Forms.MessageBox.Show("There was a problem unregistering this dll: " & e.Message)
		End Try
	End Sub
#End Region

#Region "SolidWorks Add-in Callbacks"

	Public Function ConnectToSW(ByVal ThisSW As Object, ByVal Cookie As Integer) As Boolean Implements SolidWorks.Interop.swpublished.SwAddin.ConnectToSW
		iSwApp = CType(ThisSW, SldWorks)
		addinID = Cookie

		Dim lastShown As Date
		' Registers this instance so that menu callback names such as SWSortComp are invoked on
		' it.
		iSwApp.SetAddinCallbackInfo(0, Me, addinID)

		'SolidWorksバージョンチェック
		Dim storedValue As String
		Dim i As Integer
		Dim message As String
		Dim kitFolder As String
		Dim subMenuCount As Integer
		Dim pathkey As Microsoft.Win32.RegistryKey
		Dim subMenus As Object

		Dim swRev As String = iSwApp.RevisionNumber
		' Only the first two characters of RevisionNumber are parsed; Val returns 0 for a
		' non-numeric prefix, which then fails the range test.
		Dim swCV As Double = Val(Microsoft.VisualBasic.Left(swRev, 2))

		' Outside 30 to 32 the load is refused; the timestamp in registry value "99" suppresses
		' the warning when the add-in is reloaded shortly after the warning was last shown.
		If swCV < 30 Or swCV > 32 Then
			pathkey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\CKIT\BTKIT0010100SWCK2010", True)
			If Not pathkey Is Nothing Then
				storedValue = pathkey.GetValue("99", Format(My.Computer.Clock.LocalTime, "yyyy'/'MM'/'dd HH':'mm':'ss"))
				lastShown = storedValue
				Dim sinceShown As TimeSpan = CDate(Format(My.Computer.Clock.LocalTime, "yyyy'/'MM'/'dd HH':'mm':'ss")) - lastShown
				' Example: a stored value of 10:00:00 and a current time of 10:00:12 give 12
				' seconds, inside 0.5 to 30, so the load is refused silently. A missing value
				' defaults to now, giving 0 seconds, so the message is shown.
				If sinceShown.TotalSeconds >= 0.5 And sinceShown.TotalSeconds <= 30 Then
					pathkey.Close()
					Return False
				End If
			End If

			message = "現在、使用中のツールはSolidWorks2024対応版です。" + vbCr + vbCr
			If swCV = 33 Then
				message &= "SolidWorks2025は、未対応バージョンのため、組込を中止します。"
			Else
				message &= "未対応バージョンのため、組込を中止します。"
			End If
			MsgBox(message, MsgBoxStyle.Exclamation, "ＣＡＤ便利ツール")
			If Not pathkey Is Nothing Then
				' Records when the warning was shown, creating the key if needed, for the time
				' check above.
				pathkey.SetValue("99", Format(My.Computer.Clock.LocalTime, "yyyy'/'MM'/'dd HH':'mm':'ss"))
			Else
				pathkey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\CKIT\BTKIT0010100SWCK2010")
				pathkey.SetValue("99", Format(My.Computer.Clock.LocalTime, "yyyy'/'MM'/'dd HH':'mm':'ss"))
			End If
			pathkey.Close()
			Return False
		End If

		' The connection is refused whenever MTimeCheck.LicCheck(True) returns False, and no menu
		' items are added in that case.
		If MTimeCheck.LicCheck(True) = False Then
			Return False
		End If

		'メニューの設定
		iSwApp.SetAddinCallbackInfo(0, Me, addinID)

		' The callback name "SWSortComp" must match the public method below; the item appears only
		' for assembly documents.
		iSwApp.AddMenuItem4(CInt(swDocumentTypes_e.swDocASSEMBLY), addinID, "アセンブリ構成部品並べ替え@ﾕｰﾃｨﾘﾃｨ", 0, "SWSortComp", "", "アセンブリ構成部品並べ替え", "")

		pathkey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\CKIT\BTKIT0010100SWCK2010", True)
		storedValue = pathkey.GetValue(regName, "")
		' The value is rewritten only when the stored caption and path differ from the current
		' ones.
		If storedValue <> "アセンブリ構成部品並べ替え," + My.Application.Info.DirectoryPath + "\FenleLix.dll" Then
			pathkey.SetValue(regName, "アセンブリ構成部品並べ替え," + My.Application.Info.DirectoryPath + "\FenleLix.dll")
		End If
		g_AddinMenuSW = 1
		' If the licence-return caption already exists in that submenu, another add-in supplies
		' the licence items. The flag then drops to 0, so the items are neither added here nor
		' removed on disconnect.
		subMenuCount = iSwApp.Frame.GetSubMenuCount(swDocumentTypes_e.swDocNONE, "ｺﾚｸｼｮﾝｷｯﾄ")
		If subMenuCount > 0 Then
			subMenus = iSwApp.Frame.GetSubMenus(swDocumentTypes_e.swDocNONE, "ｺﾚｸｼｮﾝｷｯﾄ")
			For i = 0 To subMenuCount - 1
				If subMenus(i) = "ライセンス返却" Then
					g_AddinMenuSW = 0
					Exit For
				End If
			Next
		End If
		If g_AddinMenuSW = 1 Then
			kitFolder = pathkey.GetValue("06", "")
			' The licence items are added only when no folder is stored under "06" or that
			' folder lacks PririmexSWCKit.dll.
			If kitFolder = "" Then
				iSwApp.AddMenuItem3(CInt(swDocumentTypes_e.swDocNONE), addinID, "ライセンス返却@ｺﾚｸｼｮﾝｷｯﾄ", -1, "PririmexLHenkyaku", "", "コレクションキットツール", "")
				iSwApp.AddMenuItem3(CInt(swDocumentTypes_e.swDocNONE), addinID, "残期間表示@ｺﾚｸｼｮﾝｷｯﾄ", -1, "PririmexLkcheck", "", "コレクションキットツール", "")
			ElseIf Dir(kitFolder & "\PririmexSWCKit.dll") = "" Then
				iSwApp.AddMenuItem3(CInt(swDocumentTypes_e.swDocNONE), addinID, "ライセンス返却@ｺﾚｸｼｮﾝｷｯﾄ", -1, "PririmexLHenkyaku", "", "コレクションキットツール", "")
				iSwApp.AddMenuItem3(CInt(swDocumentTypes_e.swDocNONE), addinID, "残期間表示@ｺﾚｸｼｮﾝｷｯﾄ", -1, "PririmexLkcheck", "", "コレクションキットツール", "")
			Else
				' A kit DLL present in the stored folder also means the licence items come from
				' elsewhere.
				g_AddinMenuSW = 0
			End If
		End If
		pathkey.Close()

		Return True
	End Function

	Public Function DisconnectFromSW() As Boolean Implements SolidWorks.Interop.swpublished.SwAddin.DisconnectFromSW
		Dim kitFolder As String
		Dim pathkey As Microsoft.Win32.RegistryKey
		iSwApp.RemoveMenu(CInt(swDocumentTypes_e.swDocASSEMBLY), "アセンブリ構成部品並べ替え@ﾕｰﾃｨﾘﾃｨ", "")
		' Mirrors ConnectToSW: the licence items are removed only if this add-in added them and
		' the kit DLL is still not found in the folder under "06".
		If g_AddinMenuSW = 1 Then
			pathkey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\CKIT\BTKIT0010100SWCK2010", True)
			kitFolder = pathkey.GetValue("06", "")
			pathkey.Close()
			If kitFolder <> "" Then
				If Dir(kitFolder & "\PririmexSWCKit.dll") <> "" Then
					g_AddinMenuSW = 0
				End If
			End If
			If g_AddinMenuSW = 1 Then
				iSwApp.RemoveMenu(CInt(swDocumentTypes_e.swDocNONE), "ライセンス返却@ｺﾚｸｼｮﾝｷｯﾄ", "")
				iSwApp.RemoveMenu(CInt(swDocumentTypes_e.swDocNONE), "残期間表示@ｺﾚｸｼｮﾝｷｯﾄ", "")
			End If
		End If

		' Releases the COM reference and runs two collect/finalize passes, so wrappers kept alive
		' by finalizable objects are freed as well.
		System.Runtime.InteropServices.Marshal.ReleaseComObject(iSwApp)
		iSwApp = Nothing
		GC.Collect()
		GC.WaitForPendingFinalizers()
		GC.Collect()
		GC.WaitForPendingFinalizers()

		Return True
	End Function

	''' <summary>
	''' Menu callbacks for the licence items; their names must equal the callback strings passed to
	''' AddMenuItem3.
	''' </summary>
	Public Sub PririmexLkcheck()
		Lkcheck()
	End Sub
	Public Sub PririmexLHenkyaku()
		Henkyaku()
	End Sub

	Public Sub SWSortComp()
		' The licence is checked again on each invocation, here with False rather than the True
		' used at connect.
		If MTimeCheck.LicCheck(False) = False Then
			MsgBox("ライセンスの取得ができないため実行できません。", MsgBoxStyle.Exclamation, "ＣＡＤ便利ツール")
			Return
		End If

		Dim swModel As ModelDoc2 = Nothing

		Try
			swModel = TryCast(iSwApp.ActiveDoc, ModelDoc2)
			If swModel Is Nothing Then Exit Sub

			' For a dirty document, Yes saves and then rechecks the flag, so a failed save stops
			' here; No and Cancel both abort.
			If swModel.GetSaveFlag Then
				If MessageBox.Show("開いているファイルが保存されていません。" & vbCrLf & _
									"保存した状態から起動する必要があります。" & vbCrLf & _
									"ファイルを保存しますか？" _
									, "アセンブリ構成部品並べ替え", System.Windows.Forms.MessageBoxButtons.YesNoCancel) = Windows.Forms.DialogResult.Yes Then
					swModel.Save3(0, 0, 0)
					If swModel.GetSaveFlag Then
						MessageBox.Show("ファイルが保存されていません。", "アセンブリ構成部品並べ替え")
						Exit Sub
					End If
				Else
					Exit Sub
				End If
			End If
		Catch ex As Exception
			Exit Sub
		Finally
			If swModel IsNot Nothing Then
				Runtime.InteropServices.Marshal.ReleaseComObject(swModel)
				swModel = Nothing
			End If
		End Try

		' The model reference has already been released, so the dialog receives only the
		' application object.
		Using frm As New SortCompDlg(Me.SwApp)
			frm.ShowDialog()
		End Using

	End Sub

#End Region

	''' <summary>
	''' Returns the connected application, which is Nothing before ConnectToSW and after
	''' DisconnectFromSW.
	''' </summary>
	Public ReadOnly Property SwApp() As SldWorks
		Get
			Return Me.iSwApp
		End Get
	End Property

End Class
