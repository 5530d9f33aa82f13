' Options dialog that launches the component sort. Radio buttons choose ascending order, separate
' part and assembly passes, and which kind goes first, and the sort button hands them to a modal
' ProgressForm and shows its result text.
Option Strict On
Option Explicit On
Option Infer Off

Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Public Class SortCompDlg
    Private swApp As SldWorks

    Private DlgTitle As String

    Public Sub New(ByVal swApp As SldWorks)
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Me.swApp = swApp
        ' The designer title is kept for the result message box.
        DlgTitle = Me.Text
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Close()
    End Sub

    Private Sub rdbSortEach_CheckedChanged(sender As Object, e As EventArgs) Handles rdbSortEach.CheckedChanged
        ' The primary-kind choice applies only when kinds are sorted separately.
        grbSortPrimary.Enabled = rdbSortEach.Checked
    End Sub

    Private Sub btnSortComp_Click(sender As Object, e As EventArgs) Handles btnSortComp.Click
        Dim FormMessage As String
        Using ipf As New ProgressForm(swApp, rdbSortASC.Checked, rdbSortEach.Checked, rdbSortFirstPart.Checked)
            ipf.StartPosition = FormStartPosition.CenterParent
            ipf.ShowDialog(Me)
            ' Read after ShowDialog returns, once the worker has set the message.
            FormMessage = ipf.ResultMessage
            ipf.Close()
        End Using
        MessageBox.Show(FormMessage, DlgTitle)
    End Sub
End Class
