<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSetting
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents btnRegist As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents lstPrinterName As System.Windows.Forms.ListBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblPrintName As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents rdoReportTypeR As System.Windows.Forms.RadioButton
    Friend WithEvents rdoReportTypeE As System.Windows.Forms.RadioButton
    Friend WithEvents rdoReportTypeEJ4 As System.Windows.Forms.RadioButton
    Friend WithEvents rdoReportTypeEJ6 As System.Windows.Forms.RadioButton

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnRegist = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.lstPrinterName = New System.Windows.Forms.ListBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblPrintName = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.rdoReportTypeE = New System.Windows.Forms.RadioButton()
        Me.rdoReportTypeR = New System.Windows.Forms.RadioButton()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.rdoReportTypeEJ4 = New System.Windows.Forms.RadioButton()
        Me.rdoReportTypeEJ6 = New System.Windows.Forms.RadioButton()
        Me.SuspendLayout()
        '
        'btnRegist
        '
        Me.btnRegist.Location = New System.Drawing.Point(248, 248)
        Me.btnRegist.Name = "btnRegist"
        Me.btnRegist.TabIndex = 0
        Me.btnRegist.Text = "適用"
        '
        'btnClose
        '
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(336, 248)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.TabIndex = 1
        Me.btnClose.Text = "閉じる"
        '
        'lstPrinterName
        '
        Me.lstPrinterName.ItemHeight = 12
        Me.lstPrinterName.Location = New System.Drawing.Point(16, 48)
        Me.lstPrinterName.Name = "lstPrinterName"
        Me.lstPrinterName.Size = New System.Drawing.Size(392, 184)
        Me.lstPrinterName.TabIndex = 5
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(112, 16)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "現在適用プリンタ名："
        '
        'lblPrintName
        '
        Me.lblPrintName.Location = New System.Drawing.Point(128, 8)
        Me.lblPrintName.Name = "lblPrintName"
        Me.lblPrintName.Size = New System.Drawing.Size(280, 16)
        Me.lblPrintName.TabIndex = 7
        '
        'Label1
        '
        Me.Label1.ForeColor = System.Drawing.Color.Red
        Me.Label1.Location = New System.Drawing.Point(16, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(392, 16)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "プリンタを変更する場合は、変更するプリンタを選択し、適用ボタンを押して下さい"
        '
        'rdoReportTypeE
        '
        Me.rdoReportTypeE.Font = New System.Drawing.Font("MS UI Gothic", 11.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdoReportTypeE.Location = New System.Drawing.Point(148, 248)
        Me.rdoReportTypeE.Name = "rdoReportTypeE"
        Me.rdoReportTypeE.Size = New System.Drawing.Size(40, 24)
        Me.rdoReportTypeE.TabIndex = 9
        Me.rdoReportTypeE.Tag = "E"
        Me.rdoReportTypeE.Text = "E"
        '
        'rdoReportTypeR
        '
        Me.rdoReportTypeR.Font = New System.Drawing.Font("MS UI Gothic", 11.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdoReportTypeR.Location = New System.Drawing.Point(192, 248)
        Me.rdoReportTypeR.Name = "rdoReportTypeR"
        Me.rdoReportTypeR.Size = New System.Drawing.Size(44, 24)
        Me.rdoReportTypeR.TabIndex = 10
        Me.rdoReportTypeR.Tag = "R"
        Me.rdoReportTypeR.Text = "R"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(20, 252)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(72, 16)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "用紙タイプ："
        '
        'rdoReportTypeEJ4
        '
        Me.rdoReportTypeEJ4.Font = New System.Drawing.Font("MS UI Gothic", 11.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdoReportTypeEJ4.Location = New System.Drawing.Point(96, 248)
        Me.rdoReportTypeEJ4.Name = "rdoReportTypeEJ4"
        Me.rdoReportTypeEJ4.Size = New System.Drawing.Size(48, 24)
        Me.rdoReportTypeEJ4.TabIndex = 12
        Me.rdoReportTypeEJ4.Tag = "EJ4"
        Me.rdoReportTypeEJ4.Text = "EJ4"
        '
        'rdoReportTypeEJ6
        '
        Me.rdoReportTypeEJ6.Font = New System.Drawing.Font("MS UI Gothic", 11.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdoReportTypeEJ6.Location = New System.Drawing.Point(96, 276)
        Me.rdoReportTypeEJ6.Name = "rdoReportTypeEJ6"
        Me.rdoReportTypeEJ6.Size = New System.Drawing.Size(48, 24)
        Me.rdoReportTypeEJ6.TabIndex = 13
        Me.rdoReportTypeEJ6.Tag = "EJ6"
        Me.rdoReportTypeEJ6.Text = "EJ6"
        '
        'frmSetting
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(426, 304)
        Me.ControlBox = False
        Me.Controls.Add(Me.rdoReportTypeEJ6)
        Me.Controls.Add(Me.rdoReportTypeEJ4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.rdoReportTypeR)
        Me.Controls.Add(Me.rdoReportTypeE)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblPrintName)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lstPrinterName)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnRegist)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmSetting"
        Me.Text = "プリンタ設定"
        Me.ResumeLayout(False)

    End Sub

End Class
