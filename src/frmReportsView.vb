' Loads print data from an XML file into a DataSet, shows it in the viewer through a Crystal
' report, and prints it. The report folder, printer name, XML file name and report type are read
' from shared fields on clsReportViewMain. The settings dialog is shown first when no printer is
' set. The DataSet is loaded when the form loads or from the open button. Its "common" table names
' the preview and print report files and the copy count, and table 1 holds the data row. Preview
' and print each load their own ReportDocument, apply CustomLogic and bind the DataSet.
Imports System.Data
Imports System.Drawing.Printing
Imports System.IO
Imports System.Windows.Forms

Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared
Imports CrystalDecisions.Windows.Forms

Public Class frmReportsView


    '''<summary>
    '''DataSetのテーブル名称(共通部)
    '''</summary>
    Public Const XML_BASE_COMMON As String = "common"

    '''<summary>
    '''XMLファイル項目名(帳票ファイル名称)
    '''</summary>
    Public Const XML_ELEMENT_PREVIEW_FILE As String = "ViewFileName"
    Public Const XML_ELEMENT_PRINT_FILE As String = "PrintFileName"

    '''<summary>
    '''XMLファイル項目名(印刷部数)
    '''</summary>
    Public Const XML_ELEMENT_PRINT_COUNT As String = "PrintCount"

    '''<summary>
    '''XMLファイル項目名(マージン
    '''</summary>
    Public Const XML_ELEMENT_MARGIN_TOP As String = "MarginTop"
    Public Const XML_ELEMENT_MARGIN_LEFT As String = "MarginLeft"

    ''' <summary>
    ''' Replaced by form load and the open button, read by LoadPreview through CustomLogic, and
    ''' passed to PrintReport by the print button.
    ''' </summary>
    Private oDataSet As New DataSet

    Private Sub frmReportsView_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim frm As New frmSetting
        Try

            Me.TopMost = True

            '設定ファイルの読込チェック
            If clsReportViewMain.strExpertReportPath = "" Then
                MsgBox("設定ファイルのレポートフォルダ（ExpertReportPath）を設定してください。", MsgBoxStyle.Critical, "設定")
                Me.Close()
                Exit Sub
            End If

            'プリンタ指定が無い場合は設定画面を表示
            If clsReportViewMain.strPrinterName = "" Then
                frm.ShowDialog(Me)
                frm.Dispose()
            End If

            ' The dialog is offered a second time if the first try left the printer empty; after
            ' that, loading goes on even with no printer.
            If clsReportViewMain.strPrinterName = "" Then
                frm = New frmSetting
                frm.ShowDialog(Me)
                frm.Dispose()
            End If

            'XML名称のチェック
            If clsReportViewMain.strXMLFileName = "" Then
                ' With no XML file name the form stays open and empty, and the open button can
                ' supply a file.
                Exit Sub
            End If

            ' At least two tables are expected, because table 1 is the data that addUndefinedItems
            ' and LoadPreview change.
            oDataSet = XMLConnecter.LoadParam(clsReportViewMain.strXMLFileName)

            '未定義項目の追加（XML後方互換のため）
            addUndefinedItems(oDataSet.Tables(1), clsReportViewMain.strReportType)

            LoadPreview(oDataSet)

        Catch ex As Exception
            ' Any load error is only shown, and the form stays open.
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' ファイルオープンボタンクリック時処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpen.Click
        '印刷用XMLファイル検索パスの設定
        Dim fileDialog As OpenFileDialog = New OpenFileDialog
        Try

            fileDialog.InitialDirectory = clsReportViewMain.strFileDialogPath
            '見えるファイルの種類を設定する
            fileDialog.Filter = _
                "印刷ファイル(*.rpxml)|*.rpxml"
            '最初に選択されているファイルの種類を指定する
            fileDialog.FilterIndex = 1
            'タイトル設定
            fileDialog.Title = "開くファイルを選択してください"
            'ダイアログを表示する
            If fileDialog.ShowDialog() = DialogResult.OK Then
                clsReportViewMain.strXMLFileName = fileDialog.FileName
                clsReportViewMain.strFileDialogPath = System.IO.Path.GetDirectoryName(fileDialog.FileName)
                oDataSet = XMLConnecter.LoadParam(clsReportViewMain.strXMLFileName)

                '未定義項目の追加（XML後方互換のため）
                addUndefinedItems(oDataSet.Tables(1), clsReportViewMain.strReportType)

                ' Runs after the file is chosen and before LoadPreview, which reads the report
                ' folder and printer name from clsReportViewMain.
                clsReportViewMain.setAppSetting() 'アプリケーション設定の読み込み

                '帳票のプレビュー
                LoadPreview(oDataSet)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub btnSetting_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSetting.Click
        Dim confForm As frmSetting = New frmSetting()
        confForm.ShowDialog(Me)

        'レポートソースが空の時は配色情報を登録しない（プレビュー前に「プリンタ設定」を押した時対策）
        If confForm.bChange AndAlso IsNothing(Me.crvPreview.ReportSource) = False Then
            '設定を反映するため起動中のレポートを閉じる
            Me.crvPreview.ReportSource.Close()
            Me.crvPreview.ReportSource = Nothing
        End If

        confForm.Dispose()
    End Sub

    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        ' Nothing is printed until a preview has set a report source.
        If IsNothing(Me.crvPreview.ReportSource) Then
            Exit Sub
        End If
        ' PrintReport loads the print layout itself rather than reusing the report shown in the
        ' viewer.
        PrintReport(Me.oDataSet, Me, clsReportViewMain.strPrinterName)
        ' The form closes with OK whether the print dialog was confirmed or cancelled, because
        ' PrintReport handles its own errors.
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    '---------------------------------------------------------
    'プレビュー
    '---------------------------------------------------------
    Private Function LoadReport(ByVal strReportPath As String) As ReportDocument
        ' Each call returns a new open document that the caller must close: the viewer closes the
        ' old one before replacing it, and PrintReport closes its copy in Finally.
        Dim rptReport As New ReportDocument
        rptReport.Load(strReportPath)
        Return rptReport
    End Function

    ''' <summary>
    ''' レポートの内容のプレビューを表示する
    ''' </summary>
    ''' <param name="dsData">プレビューするデータ</param>
    ''' <remarks>
    ''' 名前空間「Common」の共通モジュール「DataMgr」にあった処理をコピー
    ''' </remarks>
    Private Sub LoadPreview(ByVal dsData As System.Data.DataSet)
        Dim strReportPath As String
        Dim filename As String = ""
        Try

            Dim strReportDir As String
            Dim nMonth As Integer = 0
            Dim rpt As ReportDocument

            Dim customLogic As CustomLogic

            '「新帳票」は呼び出し元のアプリに依存しない
            '新帳票固定なのかペイントの新ＣＹかはペイント問わず"0"とする。
            '★CRのため固定でなくとも新帳票とする（新帳票なのに"1"とはこない）。
            If dsData.Tables(1).Rows.Count > 0 AndAlso clsReportViewMain.strReportType = "R" Then
                dsData.Tables(1).Rows(0).Item("新帳票") = "0"
                '自動車税月数の返還が「年」の時
                nMonth = getMonth(dsData.Tables(1).Rows(0).Item("税金_自動車税_月数説明"))
                dsData.Tables(1).Rows(0).Item("税金_自動車税_月数") = nMonth
                '自賠責保険月数の返還が「年」の時
                nMonth = getMonth(dsData.Tables(1).Rows(0).Item("税金_自賠責_月数説明"))
                dsData.Tables(1).Rows(0).Item("税金_自賠責保険_月数") = nMonth
                dsData.Tables(1).Rows(0).Item("税金_自動車税_月数説明") = ""
                dsData.Tables(1).Rows(0).Item("税金_自賠責_月数説明") = ""
            End If

            'レポートファイル名
            filename = dsData.Tables.Item(XML_BASE_COMMON).Rows(0).Item(XML_ELEMENT_PREVIEW_FILE)
            If filename = "rptCYUMONview.rpt" Then
                If clsReportViewMain.strReportType = "EJ4" Then
                    filename = "rptCYUMONview_EJ4.rpt"
                End If
                If clsReportViewMain.strReportType = "EJ6" Then
                    filename = "rptCYUMON_A4view_EJ6.rpt"
                End If
            End If

            'レポートファイルの格納場所
            strReportDir = clsReportViewMain.strExpertReportPath
            ' A separator is added unless one of either kind is already there, so "C:\Reports"
            ' with "a.rpt" gives "C:\Reports\a.rpt".
            If Not (strReportDir.EndsWith("\") Or strReportDir.EndsWith("/")) Then
                strReportDir = strReportDir & "\"
            End If

            strReportPath = strReportDir & filename

            ' A missing file only gives a warning; LoadReport still runs, and its failure is
            ' reported by the catch below.
            If System.IO.File.Exists(strReportPath) = False Then
                MsgBox("rptファイルが見つかりません。ファイル:" & strReportPath)
            End If

            '帳票ファイル読込み
            rpt = LoadReport(strReportPath)

            '印刷用プリンタ設定
            rpt.PrintOptions.PrinterName = clsReportViewMain.strPrinterName

            customLogic = New CustomLogic()
            ' CustomLogic reads the row from oDataSet, not from dsData, which is the same object
            ' in both callers. Row 0 must exist, or the catch reports the error.
            customLogic.process(rpt, oDataSet.Tables(1).Rows(0))

            ' データソースをセットする。
            rpt.SetDataSource(dsData)

            'メモリを開放する
            System.GC.Collect()

            ' prepares the report viewer to display the specified report and data
            If Not IsNothing(crvPreview.ReportSource) Then crvPreview.ReportSource.Close()
            ' The viewer now owns this document; the previous one was closed just before.
            crvPreview.ReportSource = rpt
            crvPreview.Zoom(2)

            ' and display the actual report and the data...
            crvPreview.RefreshReport()

            Exit Sub

        Catch ex As Exception
            ' On error the message is shown and the viewer keeps whatever it showed before.
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' 年・月の文字列から月数を取得
    ''' </summary>
    ''' <param name="pVal"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function getMonth(ByVal pVal As String) As Integer
        Dim nRet As Integer = 0
        Dim sNum As String = ""

        ' All digits are joined regardless of what separates them, so "12" gives 12 and "1-2" also
        ' gives 12. A value in years ("年") is multiplied by 12. A DBNull cell fails the string
        ' conversion, and LoadPreview's catch reports it.
        For nLoop As Integer = 0 To pVal.Length - 1
            If IsNumeric(pVal.Substring(nLoop, 1)) Then
                sNum = sNum & pVal.Substring(nLoop, 1)
            End If
        Next

        ' With no digits, sNum stays empty and 0 is returned. A run of digits too large for
        ' Integer throws when it is converted.
        If IsNumeric(sNum) Then
            nRet = CType(sNum, Integer)
            If pVal.Contains("年") Then nRet = nRet * 12
        End If

        Return nRet

    End Function

    ''' <summary>
    ''' dsData is typed Object, so its Tables lookups are bound late, at run time. A hidden
    ''' frmReportsView is created only to call LoadReport, and it is disposed in Finally.
    ''' </summary>
    Public Shared Sub PrintReport(ByVal dsData As Object, ByVal frmParent As Form, Optional ByVal strPrinterName As String = "")
        Dim frmPrint As New frmReportsView
        Dim rpt As New ReportDocument
        Dim intCopies As Integer
        Dim strReportPath As String
        Dim strReportDir As String
        Dim customLogic As CustomLogic

        ' One copy is the default when PrintCount is missing or not numeric.
        intCopies = 1

        Try

            '帳票ファイル名称の取得
            strReportPath = dsData.Tables(XML_BASE_COMMON).Rows(0).Item(XML_ELEMENT_PRINT_FILE)
            ' Uses the same EJ4 and EJ6 layout swap as the preview, but applied to the print file
            ' name.
            If strReportPath = "rptCYUMONprint.rpt" Then
                If clsReportViewMain.strReportType = "EJ4" Then
                    strReportPath = "rptCYUMONprint_EJ4.rpt"
                End If
                If clsReportViewMain.strReportType = "EJ6" Then
                    strReportPath = "rptCYUMON_A4print_EJ6.rpt"
                End If
            End If

            'レポートファイルの格納場所
            strReportDir = clsReportViewMain.strExpertReportPath
            If Not (strReportDir.EndsWith("\") Or strReportDir.EndsWith("/")) Then
                strReportDir = strReportDir & "\"
            End If

            '帳票ファイル読込み
            rpt = frmPrint.LoadReport(strReportDir & strReportPath)
            rpt.SetDataSource(dsData)
            customLogic = New CustomLogic()
            ' Unlike the preview, the data source is bound here before CustomLogic sets the
            ' formula fields.
            customLogic.process(rpt, dsData.Tables(1).Rows(0))

            '印刷部数の取得（開始ページはページ設定で対応のため未設定）
            If IsNumeric(dsData.Tables(XML_BASE_COMMON).Rows(0).Item(XML_ELEMENT_PRINT_COUNT)) Then
                intCopies = dsData.Tables(XML_BASE_COMMON).Rows(0).Item(XML_ELEMENT_PRINT_COUNT)
            End If

            Dim dlgPrint As New Windows.Forms.PrintDialog

            'プリンタ設定取得
            dlgPrint.PrinterSettings = New System.Drawing.Printing.PrinterSettings
            With dlgPrint
                .PrinterSettings.PrinterName = strPrinterName
                .PrinterSettings.FromPage = 1
                ' The report is formatted to count its pages, so the dialog's page range starts as
                ' the whole report.
                .PrinterSettings.ToPage = rpt.FormatEngine.GetLastPageNumber(New ReportPageRequestContext)
                .AllowPrintToFile = False
                .AllowSelection = True
                ' The user may narrow the page range or change the copy count; whatever the dialog
                ' returns goes to PrintToPrinter below.
                .AllowSomePages = True
                .PrinterSettings.Copies = intCopies
                .PrinterSettings.DefaultPageSettings.Margins.Bottom = 300
                .PrinterSettings.DefaultPageSettings.Margins.Left = 450
                .PrinterSettings.DefaultPageSettings.Margins.Right = 250
                .PrinterSettings.DefaultPageSettings.Margins.Top = 350
            End With

            If dlgPrint.ShowDialog(frmParent) = Windows.Forms.DialogResult.OK Then
                Dim printerSetting As PrinterSettings = dlgPrint.PrinterSettings
                'マージン設定
                Dim margins As PageMargins = rpt.PrintOptions.PageMargins
                margins.bottomMargin = printerSetting.DefaultPageSettings.Margins.Bottom
                margins.leftMargin = printerSetting.DefaultPageSettings.Margins.Left
                margins.rightMargin = printerSetting.DefaultPageSettings.Margins.Right
                margins.topMargin = printerSetting.DefaultPageSettings.Margins.Top
                rpt.PrintOptions.ApplyPageMargins(margins)

                'PrinterNameの設定
                rpt.PrintOptions.PrinterName = printerSetting.PrinterName
                'paperSettingsの設定
                rpt.PrintOptions.PaperSource = GetPaperSourceKind(printerSetting.PrinterName)
                'print
                rpt.PrintToPrinter(printerSetting.Copies, False, printerSetting.FromPage, printerSetting.ToPage)

                printerSetting = Nothing
            End If


            dlgPrint.Dispose()
        Catch ex As Exception
            ' Errors are only shown. Finally closes the report and disposes the helper form on
            ' success, cancel or error.
            MsgBox(ex.Message)
        Finally
            rpt.Close()
            frmPrint.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' 印刷トレイの取得
    ''' </summary>
    ''' <param name="sPrinterName"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' 名前空間「Common」の共通モジュール「Common」にあった処理をコピー
    ''' </remarks>
    Public Shared Function GetPaperSourceKind(ByVal sPrinterName As String) As Integer
        ' A new PrintDocument is pointed at the named printer so that its default page settings
        ' report that printer's tray. The tray kind is returned as an Integer for Crystal's
        ' PaperSource.
        Dim oDoc As New System.Drawing.Printing.PrintDocument
        oDoc.PrinterSettings.PrinterName = sPrinterName
        Dim oPageSetting As PageSettings = oDoc.PrinterSettings.DefaultPageSettings

        Return CInt(oPageSetting.PaperSource.Kind)
    End Function

    ''' <summary>
    ''' 未定義項目の追加
    ''' </summary>
    ''' <param name="dt">追加テーブル</param>
    ''' <param name="reportType">帳票区分</param>
    ''' <remarks></remarks>
    Private Sub addUndefinedItems(ByVal dt As DataTable, ByVal reportType As String)
        ' Only EJ4 gets the two e-mail columns, so that older XML without them still binds.
        If reportType = "EJ4" Then
            addUndefinedItem(dt, "E_MAIL_First", "")
            addUndefinedItem(dt, "E_MAIL_Second", "")
        End If
    End Sub

    ''' <summary>
    ''' 未定義項目を追加（カラムの追加とデフォルト値の設定）
    ''' </summary>
    ''' <param name="dt">追加テーブル</param>
    ''' <param name="columnName">追加カラム名</param>
    ''' <param name="defaultValue">デフォルト値</param>
    ''' <remarks></remarks>
    Private Sub addUndefinedItem(ByVal dt As DataTable, ByVal columnName As String, ByVal defaultValue As String)
        ' An existing column and its values are left alone. A new column gets the default only in
        ' row 0, which must exist; any other rows stay DBNull.
        If dt.Columns.Contains(columnName) = False Then
            dt.Columns.Add(columnName)
            dt.Rows(0).Item(columnName) = defaultValue
        End If
    End Sub
End Class
