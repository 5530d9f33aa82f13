<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SortCompDlg
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnSortComp = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.grbSortPrimary = New System.Windows.Forms.GroupBox()
        Me.rdbSortFirstPart = New System.Windows.Forms.RadioButton()
        Me.rdbSortFirstAssy = New System.Windows.Forms.RadioButton()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.rdbSortDesc = New System.Windows.Forms.RadioButton()
        Me.rdbSortASC = New System.Windows.Forms.RadioButton()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.rdbSortNotEach = New System.Windows.Forms.RadioButton()
        Me.rdbSortEach = New System.Windows.Forms.RadioButton()
        Me.grbSortPrimary.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnSortComp
        '
        Me.btnSortComp.Location = New System.Drawing.Point(69, 224)
        Me.btnSortComp.Name = "btnSortComp"
        Me.btnSortComp.Size = New System.Drawing.Size(87, 30)
        Me.btnSortComp.TabIndex = 13
        Me.btnSortComp.Text = "実行"
        Me.btnSortComp.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(162, 224)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(87, 30)
        Me.btnClose.TabIndex = 12
        Me.btnClose.Text = "閉じる"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'grbSortPrimary
        '
        Me.grbSortPrimary.Controls.Add(Me.rdbSortFirstPart)
        Me.grbSortPrimary.Controls.Add(Me.rdbSortFirstAssy)
        Me.grbSortPrimary.Location = New System.Drawing.Point(12, 134)
        Me.grbSortPrimary.Name = "grbSortPrimary"
        Me.grbSortPrimary.Size = New System.Drawing.Size(237, 67)
        Me.grbSortPrimary.TabIndex = 15
        Me.grbSortPrimary.TabStop = False
        Me.grbSortPrimary.Text = "分けて並べ替える際の優先順位"
        '
        'rdbSortFirstPart
        '
        Me.rdbSortFirstPart.AutoSize = True
        Me.rdbSortFirstPart.Location = New System.Drawing.Point(16, 40)
        Me.rdbSortFirstPart.Name = "rdbSortFirstPart"
        Me.rdbSortFirstPart.Size = New System.Drawing.Size(121, 16)
        Me.rdbSortFirstPart.TabIndex = 1
        Me.rdbSortFirstPart.Text = "部品、アセンブリの順"
        Me.rdbSortFirstPart.UseVisualStyleBackColor = True
        '
        'rdbSortFirstAssy
        '
        Me.rdbSortFirstAssy.AutoSize = True
        Me.rdbSortFirstAssy.Checked = True
        Me.rdbSortFirstAssy.Location = New System.Drawing.Point(16, 18)
        Me.rdbSortFirstAssy.Name = "rdbSortFirstAssy"
        Me.rdbSortFirstAssy.Size = New System.Drawing.Size(121, 16)
        Me.rdbSortFirstAssy.TabIndex = 0
        Me.rdbSortFirstAssy.TabStop = True
        Me.rdbSortFirstAssy.Text = "アセンブリ、部品の順"
        Me.rdbSortFirstAssy.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.rdbSortDesc)
        Me.GroupBox3.Controls.Add(Me.rdbSortASC)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(237, 43)
        Me.GroupBox3.TabIndex = 16
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "並べ替えの順序"
        '
        'rdbSortDesc
        '
        Me.rdbSortDesc.AutoSize = True
        Me.rdbSortDesc.Location = New System.Drawing.Point(118, 18)
        Me.rdbSortDesc.Name = "rdbSortDesc"
        Me.rdbSortDesc.Size = New System.Drawing.Size(47, 16)
        Me.rdbSortDesc.TabIndex = 1
        Me.rdbSortDesc.Text = "降順"
        Me.rdbSortDesc.UseVisualStyleBackColor = True
        '
        'rdbSortASC
        '
        Me.rdbSortASC.AutoSize = True
        Me.rdbSortASC.Checked = True
        Me.rdbSortASC.Location = New System.Drawing.Point(16, 18)
        Me.rdbSortASC.Name = "rdbSortASC"
        Me.rdbSortASC.Size = New System.Drawing.Size(47, 16)
        Me.rdbSortASC.TabIndex = 0
        Me.rdbSortASC.TabStop = True
        Me.rdbSortASC.Text = "昇順"
        Me.rdbSortASC.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.rdbSortNotEach)
        Me.GroupBox4.Controls.Add(Me.rdbSortEach)
        Me.GroupBox4.Location = New System.Drawing.Point(12, 61)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(237, 67)
        Me.GroupBox4.TabIndex = 16
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "並べ替えの方法"
        '
        'rdbSortNotEach
        '
        Me.rdbSortNotEach.AutoSize = True
        Me.rdbSortNotEach.Location = New System.Drawing.Point(16, 40)
        Me.rdbSortNotEach.Name = "rdbSortNotEach"
        Me.rdbSortNotEach.Size = New System.Drawing.Size(139, 16)
        Me.rdbSortNotEach.TabIndex = 1
        Me.rdbSortNotEach.Text = "部品とアセンブリを混ぜる"
        Me.rdbSortNotEach.UseVisualStyleBackColor = True
        '
        'rdbSortEach
        '
        Me.rdbSortEach.AutoSize = True
        Me.rdbSortEach.Checked = True
        Me.rdbSortEach.Location = New System.Drawing.Point(16, 18)
        Me.rdbSortEach.Name = "rdbSortEach"
        Me.rdbSortEach.Size = New System.Drawing.Size(139, 16)
        Me.rdbSortEach.TabIndex = 0
        Me.rdbSortEach.TabStop = True
        Me.rdbSortEach.Text = "部品とアセンブリを分ける"
        Me.rdbSortEach.UseVisualStyleBackColor = True
        '
        'SortCompDlg
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(261, 266)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.grbSortPrimary)
        Me.Controls.Add(Me.btnSortComp)
        Me.Controls.Add(Me.btnClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SortCompDlg"
        Me.Text = "アセンブリ構成部品並べ替え"
        Me.grbSortPrimary.ResumeLayout(False)
        Me.grbSortPrimary.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnSortComp As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents grbSortPrimary As System.Windows.Forms.GroupBox
    Friend WithEvents rdbSortFirstPart As System.Windows.Forms.RadioButton
    Friend WithEvents rdbSortFirstAssy As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents rdbSortDesc As System.Windows.Forms.RadioButton
    Friend WithEvents rdbSortASC As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents rdbSortNotEach As System.Windows.Forms.RadioButton
    Friend WithEvents rdbSortEach As System.Windows.Forms.RadioButton
End Class
