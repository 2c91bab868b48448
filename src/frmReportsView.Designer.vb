<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReportsView
    Inherits System.Windows.Forms.Form

    'Form はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents crvPreview As CrystalDecisions.Windows.Forms.CrystalReportViewer
    Friend WithEvents btnPrint As System.Windows.Forms.Button
    Friend WithEvents btnCLOSE As System.Windows.Forms.Button
    Friend WithEvents btnOpen As System.Windows.Forms.Button
    Friend WithEvents btnSetting As System.Windows.Forms.Button


    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.crvPreview = New CrystalDecisions.Windows.Forms.CrystalReportViewer
        Me.btnPrint = New System.Windows.Forms.Button
        Me.btnCLOSE = New System.Windows.Forms.Button
        Me.btnOpen = New System.Windows.Forms.Button
        Me.btnSetting = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'crvPreview
        '
        Me.crvPreview.ActiveViewIndex = -1
        Me.crvPreview.BackColor = System.Drawing.SystemColors.Control
        Me.crvPreview.DisplayGroupTree = False
        Me.crvPreview.Location = New System.Drawing.Point(0, 0)
        Me.crvPreview.Name = "crvPreview"
        Me.crvPreview.ReportSource = Nothing
        Me.crvPreview.ShowCloseButton = False
        Me.crvPreview.ShowExportButton = False
        Me.crvPreview.ShowGotoPageButton = False
        Me.crvPreview.ShowGroupTreeButton = False
        Me.crvPreview.ShowPrintButton = False
        Me.crvPreview.ShowRefreshButton = False
        Me.crvPreview.ShowTextSearchButton = False
        Me.crvPreview.Size = New System.Drawing.Size(1024, 768)
        Me.crvPreview.TabIndex = 0
        '
        'btnPrint
        '
        Me.btnPrint.BackColor = System.Drawing.SystemColors.Control
        Me.btnPrint.Location = New System.Drawing.Point(864, 0)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(80, 28)
        Me.btnPrint.TabIndex = 2
        Me.btnPrint.Text = "印刷"
        '
        'btnCLOSE
        '
        Me.btnCLOSE.BackColor = System.Drawing.SystemColors.Control
        Me.btnCLOSE.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCLOSE.Location = New System.Drawing.Point(944, 0)
        Me.btnCLOSE.Name = "btnCLOSE"
        Me.btnCLOSE.Size = New System.Drawing.Size(80, 28)
        Me.btnCLOSE.TabIndex = 1
        Me.btnCLOSE.Text = "閉じる"
        '
        'btnOpen
        '
        Me.btnOpen.Location = New System.Drawing.Point(152, 0)
        Me.btnOpen.Name = "btnOpen"
        Me.btnOpen.Size = New System.Drawing.Size(80, 22)
        Me.btnOpen.TabIndex = 3
        Me.btnOpen.Text = "ファイルを開く"
        '
        'btnSetting
        '
        Me.btnSetting.Location = New System.Drawing.Point(232, 0)
        Me.btnSetting.Name = "btnSetting"
        Me.btnSetting.Size = New System.Drawing.Size(80, 22)
        Me.btnSetting.TabIndex = 4
        Me.btnSetting.Text = "プリンタ設定"
        '
        'frmReportsView
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(1024, 768)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnSetting)
        Me.Controls.Add(Me.btnOpen)
        Me.Controls.Add(Me.btnPrint)
        Me.Controls.Add(Me.btnCLOSE)
        Me.Controls.Add(Me.crvPreview)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmReportsView"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "extreme 印刷プレビュー"
        Me.ResumeLayout(False)

    End Sub

End Class
