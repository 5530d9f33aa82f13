Imports FenleLix
Imports SolidWorks.Interop.sldworks

''' <summary>
''' Each test drives SortCompDlg through its named controls and then reads the order that
''' ReorderComponents left in the document's feature list.
''' </summary>
Public Class SortTests
    ''' <summary>
    ''' Opens SortCompDlg on an assembly of Bolt-3, Sub-1, Bolt-12, Arm-1 and Base-1 after an origin,
    ''' checks the options, clicks 実行 and returns the message boxes and the tree that remains.
    ''' </summary>
    Private Shared Function Sort(ByVal withComponents As Boolean, ParamArray options As String()) As (Messages As List(Of String), Tree As String, Dialog As SortCompDlg)
        ' The origin feature stays first in every expected tree, so only component features are
        ' moved.
        Dim doc As New AssemblyDoc()
        doc.AddFeature("OriginProfileFeature")
        If withComponents Then
            ' Extensions differ in case (.sldprt, .SldPrt, .SLDASM, .sldasm), so the results show
            ' parts and subassemblies being told apart regardless of case.
            doc.AddFeature("Reference", New Component2("Bolt-3", "C:\parts\Bolt.sldprt"))
            doc.AddFeature("Reference", New Component2("Sub-1", "C:\parts\Sub.SLDASM"))
            doc.AddFeature("Reference", New Component2("Bolt-12", "C:\parts\Bolt.SldPrt"))
            doc.AddFeature("Reference", New Component2("Arm-1", "C:\parts\Arm.sldprt"))
            doc.AddFeature("Reference", New Component2("Base-1", "C:\parts\Base.sldasm"))
        End If
        Dim dlg As New SortCompDlg(New SldWorks("31.1.0") With {.ActiveDoc = doc})
        ' The form must be shown before its controls can be clicked. Controls.Find with True also
        ' searches inside group boxes.
        dlg.Show()
        For Each name As String In options
            CType(dlg.Controls.Find(name, True)(0), RadioButton).Checked = True
        Next
        ' PerformClick runs the sort before returning, so Closing captures every box that the sort
        ' raises.
        Dim messages As List(Of String) = Closing(Sub() CType(dlg.Controls.Find("btnSortComp", True)(0), Button).PerformClick())
        ' Under Mono, ?. on these COM objects gives Nothing: the test asks with TypeOf instead.
        Dim tree As String = String.Join(",", doc.Features.Select(Function(f) If(TypeOf f.GetSpecificFeature2() Is Component2, CType(f.GetSpecificFeature2(), Component2).Name2, f.GetTypeName2())))
        Return (messages, tree, dlg)
    End Function

    <Fact>
    Public Sub RunSortsByDefaultAndCloseClosesTheDialog()
        Dim result = Sort(True)
        ' By default subassemblies come first (Base-1, Sub-1) and then parts (Arm-1, Bolt-12,
        ' Bolt-3), each group ascending.
        Assert.Equal("OriginProfileFeature,Base-1,Sub-1,Arm-1,Bolt-12,Bolt-3", result.Tree)
        Assert.Equal({"アセンブリ構成部品並べ替え: 並べ替えが完了しました。"}, result.Messages)
        CType(result.Dialog.Controls.Find("btnClose", True)(0), Button).PerformClick()
        Assert.True(result.Dialog.IsDisposed)
    End Sub

    <Theory>
    <InlineData("rdbSortDesc", "Sub-1,Base-1,Bolt-12,Bolt-3,Arm-1")>
    <InlineData("rdbSortFirstPart", "Arm-1,Bolt-12,Bolt-3,Base-1,Sub-1")>
    <InlineData("rdbSortNotEach", "Arm-1,Base-1,Bolt-12,Bolt-3,Sub-1")>
    Public Sub OptionsSetTheOrder(ByVal optionName As String, ByVal order As String)
        Dim result = Sort(True, optionName)
        Assert.Equal("OriginProfileFeature," & order, result.Tree)
        ' Mixing parts and subassemblies leaves no priority to choose.
        Assert.Equal(optionName <> "rdbSortNotEach", result.Dialog.Controls.Find("grbSortPrimary", True)(0).Enabled)
        result.Dialog.Close()
    End Sub

    <Fact>
    Public Sub AnAssemblyWithoutComponentsIsLeftAsItIs()
        ' With only the origin feature present, the run reports that there are no components and
        ' reorders nothing.
        Dim result = Sort(False)
        Assert.Equal("OriginProfileFeature", result.Tree)
        Assert.Equal({"アセンブリ構成部品並べ替え: 構成部品がありません。"}, result.Messages)
        result.Dialog.Close()
    End Sub

    <Fact>
    Public Sub AnExceptionInTheWorkIsReported()
        ' No ActiveDoc is set, so the work throws. The dialog reports it in one box whose text
        ' starts with the exception notice and a line break.
        Dim dlg As New SortCompDlg(New SldWorks("31.1.0"))
        dlg.Show()
        Dim messages As List(Of String) = Closing(Sub() CType(dlg.Controls.Find("btnSortComp", True)(0), Button).PerformClick())
        Assert.StartsWith("アセンブリ構成部品並べ替え: 実行中に例外が発生" & vbCrLf, Assert.Single(messages))
        dlg.Close()
    End Sub

    <Fact>
    Public Sub SortMenuItemStopsWithoutALicence()
        ' With the licence refused, SWSortComp shows its own message and opens no dialog, which
        ' the next line checks through OpenForms.
        Assert.Equal({"ＣＡＤ便利ツール: ライセンスの取得ができないため実行できません。"}, Closing(AddressOf New SwAddin().SWSortComp))
        Assert.Empty(Application.OpenForms.OfType(Of SortCompDlg)())
    End Sub
End Class
