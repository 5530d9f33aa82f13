' Reorders the top-level components of the active SolidWorks assembly by name, doing the work on a
' BackgroundWorker while this form is shown modally. The constructor stores the sort options, and
' the Shown handler packs them into a tuple for DoWork. DoWork walks the feature tree, groups
' component instances by base name, builds an ordered list and repositions each component along
' it. The outcome text goes back through e.Result, and RunWorkerCompleted copies it into
' ResultMessage and closes the form, so callers read ResultMessage only after ShowDialog returns.
Option Strict On
Option Explicit On
Option Infer Off

Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports System.Runtime.InteropServices

Public Class ProgressForm
    Private _swApp As SldWorks
    Private _SortASC As Boolean
    Private _SortEach As Boolean
    Private _SortFirstPart As Boolean
    ''' <summary>
    ''' Empty until the worker finishes; it then holds the completion, empty-assembly or exception
    ''' text.
    ''' </summary>
    Private _ResultMessage As String

    Public Sub New(swApp As SldWorks, SortASC As Boolean, SortEach As Boolean, SortFirstPart As Boolean)
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        _swApp = swApp
        _SortASC = SortASC
        _SortEach = SortEach
        _SortFirstPart = SortFirstPart
        _ResultMessage = ""
    End Sub
    Public ReadOnly Property ResultMessage As String
        Get
            Return Me._ResultMessage
        End Get
    End Property

    Private Sub ProgressForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Starting the worker here rather than in the constructor means it runs only once the form
        ' is on screen; RunWorkerCompleted closes the form again.
        Dim args As Tuple(Of SldWorks, Boolean, Boolean, Boolean)
        args = Tuple.Create(_swApp, _SortASC, _SortEach, _SortFirstPart)
        bwSortComp.WorkerReportsProgress = True
        bwSortComp.WorkerSupportsCancellation = True
        bwSortComp.RunWorkerAsync(args)
    End Sub

    Private Sub bwSortComp_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bwSortComp.DoWork
        Dim args As Tuple(Of SldWorks, Boolean, Boolean, Boolean) = TryCast(e.Argument, Tuple(Of SldWorks, Boolean, Boolean, Boolean))
        Dim swApp As SldWorks = args.Item1
        Dim SortASC As Boolean = args.Item2
        Dim SortEach As Boolean = args.Item3
        Dim SortFirstPart As Boolean = args.Item4
        Dim SortMessage As String = ""
        Dim swModel As ModelDoc2 = Nothing
        Dim swAssy As AssemblyDoc = Nothing
        Try
            swModel = TryCast(swApp.ActiveDoc, ModelDoc2)
            ' A part or drawing as the active document makes this cast throw, and the Catch turns
            ' that into the returned message.
            swAssy = CType(swModel, AssemblyDoc)
            Dim PartFeatures As SortedList(Of String, SortedList(Of String, Component2))
            Dim AssyFeatures As SortedList(Of String, SortedList(Of String, Component2))
            ' Without SortEach both names point at one list, so parts and subassemblies share one
            ' name order; with it they stay apart for the separate passes below.
            If SortEach Then
                PartFeatures = New SortedList(Of String, SortedList(Of String, Component2))(StringComparer.OrdinalIgnoreCase)
                AssyFeatures = New SortedList(Of String, SortedList(Of String, Component2))(StringComparer.OrdinalIgnoreCase)
            Else
                PartFeatures = New SortedList(Of String, SortedList(Of String, Component2))(StringComparer.OrdinalIgnoreCase)
                AssyFeatures = PartFeatures
            End If
            Dim SortOJ As SortedList(Of String, SortedList(Of String, Component2)) = Nothing
            Dim SortOJSub As SortedList(Of String, Component2) = Nothing
            Dim swSubFeature As Component2 = Nothing
            Dim swRefComp As Component2 = Nothing
            Dim swFeat As Feature = CType(swModel.FirstFeature(), Feature)
            Do While swFeat IsNot Nothing
                Dim featureType As String = swFeat.GetTypeName2()
                ' Only "Reference" features are taken as components, and the first one seen
                ' becomes the anchor that the reorder chain starts from.
                If featureType = "Reference" Then
                    swSubFeature = TryCast(swFeat.GetSpecificFeature2(), Component2)
                    If swRefComp Is Nothing Then
                        swRefComp = swSubFeature
                    End If
                    ' A path with neither extension leaves SortOJ as it was chosen for the
                    ' previous component.
                    Select Case True
                        Case swSubFeature.GetPathName().EndsWith(".sldprt", StringComparison.OrdinalIgnoreCase)
                            SortOJ = PartFeatures
                        Case swSubFeature.GetPathName().EndsWith(".sldasm", StringComparison.OrdinalIgnoreCase)
                            SortOJ = AssyFeatures
                    End Select
                    Dim FeatureNameWithoutNumber As String
                    Dim CompName As String = swSubFeature.Name2
                    ' Cutting at the last hyphen groups instances, so "Bolt-2" goes under "Bolt",
                    ' while a hyphen at index 0 or no hyphen keeps the full name. Groups compare
                    ' case-insensitively and instance names use the default comparer; a repeated
                    ' instance name makes Add throw into the Catch.
                    Dim sepLocation As Integer = CompName.LastIndexOf("-"c)
                    If sepLocation > 0 Then
                        FeatureNameWithoutNumber = CompName.Substring(0, sepLocation)
                    Else
                        FeatureNameWithoutNumber = CompName
                    End If

                    If Not SortOJ.TryGetValue(FeatureNameWithoutNumber, SortOJSub) Then
                        SortOJSub = New SortedList(Of String, Component2)
                        SortOJ.Add(FeatureNameWithoutNumber, SortOJSub)
                    End If
                    SortOJSub.Add(CompName, swSubFeature)
                End If
                ' The next feature is fetched before the current COM object is released, because
                ' the walk depends on it.
                Dim swNextFeat As Feature = CType(swFeat.GetNextFeature(), Feature)
                Marshal.ReleaseComObject(swFeat)
                swFeat = swNextFeat
                swNextFeat = Nothing
            Loop
            ' With SortEach off, both tests read the same list.
            If PartFeatures.Count = 0 AndAlso AssyFeatures.Count = 0 Then
                e.Result = "構成部品がありません。"
                Return
            End If
            Dim sortedCompG As New List(Of SortedList(Of String, Component2))
            ' The kind not chosen as primary is queued first, then the primary kind. Each kind's
            ' groups come in ascending key order, reversed to descending when SortASC is set.
            If SortEach Then
                SortOJ = If(SortFirstPart, AssyFeatures, PartFeatures)
                Dim sortedSecondKind As SortedList(Of String, Component2)() = SortOJ.Values.ToArray()
                If SortASC Then
                    Array.Reverse(sortedSecondKind)
                End If
                sortedCompG.AddRange(sortedSecondKind)
                SortOJ = If(SortFirstPart, PartFeatures, AssyFeatures)
                Dim sortedFirstKind As SortedList(Of String, Component2)() = SortOJ.Values.ToArray()
                If SortASC Then
                    Array.Reverse(sortedFirstKind)
                End If
                sortedCompG.AddRange(sortedFirstKind)
            Else
                Dim sortedF As SortedList(Of String, Component2)() = PartFeatures.Values.ToArray()
                If SortASC Then
                    Array.Reverse(sortedF)
                End If
                sortedCompG.AddRange(sortedF)
            End If
            Dim sortedComp As New List(Of Component2)()
            For Each dicF As SortedList(Of String, Component2) In sortedCompG
                ' Instances within a group are always queued in descending name order.
                sortedComp.AddRange(dicF.Values.ToArray().Reverse())
            Next
            ' For example, take parts Bolt-1, Bolt-2, Nut-1 and Plate-1 with SortEach off and
            ' SortASC on. The groups become Plate, Nut, Bolt, so the queue is Plate-1, Nut-1,
            ' Bolt-2, Bolt-1. Each component is reordered relative to the one handled before it,
            ' and the first relative to the anchor, so placement mode 2 applied along this chain
            ' sets the final order. The anchor itself is skipped if it comes up.
            For I As Integer = 0 To sortedComp.Count - 1
                swSubFeature = sortedComp(I)
                If swRefComp IsNot swSubFeature Then
                    swAssy.ReorderComponents(swSubFeature, swRefComp, 2)
                End If
                swRefComp = swSubFeature
            Next
            swSubFeature = Nothing
            swRefComp = Nothing
            ' Components are released only after all moves, because each one is used as the next
            ' reference.
            For I As Integer = 0 To sortedComp.Count - 1
                Marshal.ReleaseComObject(sortedComp(I))
                sortedComp(I) = Nothing
            Next
        Catch ex As Exception
            ' Any failure, including a cast or duplicate-name error, ends up as this message, and
            ' the Finally still releases the model.
            e.Result = "実行中に例外が発生" & vbCrLf & ex.Message
            Return
        Finally
            swAssy = Nothing
            If swModel IsNot Nothing Then
                Marshal.ReleaseComObject(swModel)
                swModel = Nothing
            End If
        End Try
        ' Reached only when neither Return above ran.
        e.Result = "並べ替えが完了しました。"
    End Sub

    Private Sub bwSortComp_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bwSortComp.RunWorkerCompleted
        ' ResultMessage is meaningful only from here on, and closing the form ends the caller's
        ' ShowDialog.
        _ResultMessage = TryCast(e.Result, String)
        Me.Close()
    End Sub
End Class
