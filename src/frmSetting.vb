' Lets the user choose a printer and paper type, which are held in shared fields of
' clsReportViewMain. On load, the form lists the installed printers, selects the one matching the
' saved name, and checks the radio button for the saved type code. On register, it validates both
' choices, writes them back, persists them with setAppSetting, and closes.
Imports System.Drawing.Printing
Imports System.Security.Permissions

Public Class frmSetting

    ''' <summary>
    ''' This is set when the new values are assigned, before setAppSetting runs, so it stays True
    ''' even if persisting then fails.
    ''' </summary>
    Public bChange As Boolean = False
    Private Sub frmSetting_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '// 適用プリンタ名を画面に表示する
        lblPrintName.Text = ""
        If clsReportViewMain.strPrinterName <> "" Then
            lblPrintName.Text = clsReportViewMain.strPrinterName
        End If

        '// プリンタ名をリストに設定
        Dim strPrinter As String
        For Each strPrinter In System.Drawing.Printing.PrinterSettings.InstalledPrinters
            lstPrinterName.Items.Add(strPrinter)
            ' Selection follows the item just added. A saved name that is not among the installed
            ' printers leaves nothing selected, although the label still shows that name.
            If clsReportViewMain.strPrinterName = strPrinter Then
                lstPrinterName.SelectedIndex = lstPrinterName.Items.Count - 1
            End If
        Next

        '// 用紙タイプを設定
        If clsReportViewMain.strReportType <> "" Then
            ' An unrecognised code leaves every button unchecked, and YoushiType then reports an
            ' empty string.
            If clsReportViewMain.strReportType = "R" Then
                rdoReportTypeR.Checked = True
            ElseIf clsReportViewMain.strReportType = "E" Then
                rdoReportTypeE.Checked = True
            ElseIf clsReportViewMain.strReportType = "EJ4" Then
                rdoReportTypeEJ4.Checked = True
            ElseIf clsReportViewMain.strReportType = "EJ6" Then
                rdoReportTypeEJ6.Checked = True
            End If
        End If
    End Sub

    '-- 保存処理 -------------------------------------------------------------
    Private Sub btnRegist_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRegist.Click

        '// 選択されているプリンター限定の場合、選択されているかチェックする
        If lstPrinterName.SelectedIndex < 0 Then
            MsgBox("使用するプリンターを設定してください。", MsgBoxStyle.Critical, "設定")
            Exit Sub
        End If

        '// 用紙タイプのチェック
        If YoushiType = "" Then
            MsgBox("使用する用紙タイプを設定してください。", MsgBoxStyle.Critical, "設定")
            Exit Sub
        End If

        Try
            clsReportViewMain.strPrinterName = CType(lstPrinterName.SelectedItem, String)
            clsReportViewMain.strReportType = YoushiType
            bChange = True
            clsReportViewMain.setAppSetting()
            lblPrintName.Text = clsReportViewMain.strPrinterName
        Catch ex As Exception
            MsgBox(ex.Message)
            Me.Close()
        End Try
        Me.Close()

    End Sub

    ''' <summary>
    ''' Maps the checked radio button to its type code, testing E, then R, then EJ4, then EJ6. It
    ''' returns an empty string when none is checked, and the save handler rejects that.
    ''' </summary>
    Private ReadOnly Property YoushiType() As String
        Get
            Dim strYoushiType As String = ""
            If rdoReportTypeE.Checked = True Then
                strYoushiType = "E"
            ElseIf rdoReportTypeR.Checked Then
                strYoushiType = "R"
            ElseIf rdoReportTypeEJ4.Checked Then
                strYoushiType = "EJ4"
            ElseIf rdoReportTypeEJ6.Checked Then
                strYoushiType = "EJ6"
            End If
            Return strYoushiType
        End Get
    End Property

End Class
