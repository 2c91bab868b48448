Imports System.IO
Imports System.Windows.Forms
Imports CrystalDecisions.Windows.Forms
Imports Xunit

Public Class PreviewTests

    ''' <summary>
    ''' Returns the preview viewer's text, which the viewer stub fills with the rendered report
    ''' lines, layout file name first.
    ''' </summary>
    Private Shared Function Shown(ByVal window As Form) As String
        Return User.Find(Of CrystalReportViewer)(window, "crvPreview").Text
    End Function

    <Fact>
    Public Sub TypeRTakesMonthCountsAndShowsTaxIncludedWarranty()
        ' The order's "25ヶ月" becomes "2年", and the preview must then show 24 in the 自賠責保険 month
        ' field while its explanation field stays empty.
        Dim session As New User("PDF", "R", User.Order("25ヶ月", "2年"))
        Dim text As String = Shown(session.Run())
        Assert.Empty(session.Messages)
        Assert.StartsWith("rptCYUMONview.rpt", text)
        Assert.Contains("販売諸費用名称13: ""中古車保証 1年""", text)
        Assert.Contains("販売諸費用金額13: 22000", text)
        Assert.Contains("新帳票: 0", text)
        Assert.Contains("税金_自動車税_月数: 10", text)
        Assert.Contains("税金_自賠責保険_月数: 24", text)
        ' A field name followed straight by a line break means that field's text is empty.
        Assert.Contains("税金_自賠責_月数説明: " & Environment.NewLine, text)
        Assert.Contains("顧客名: 山田 太郎", text)
    End Sub

    <Fact>
    Public Sub EJ4AddsMailColumnsAndShowsTaxExcludedWarranty()
        ' Changes the order's tax category value from 1 to 2, and the warranty amount must then
        ' read 20000 instead of the 22000 seen with the unchanged order.
        Dim session As New User("PDF", "EJ4", User.Order("<諸費用_販売価格_課税区分>1<", "<諸費用_販売価格_課税区分>2<"))
        Dim text As String = Shown(session.Run())
        Assert.StartsWith("rptCYUMONview_EJ4.rpt", text)
        Assert.Contains("販売諸費用金額13: 20000", text)
        Assert.Contains("E_MAIL_First: " & Environment.NewLine, text)
        Assert.Contains("E_MAIL_Second: ", text)
        Assert.Contains("新帳票: 1", text)
    End Sub

    <Fact>
    Public Sub WarrantyWithoutTaxCategoryShowsTaxExcludedAmount()
        ' Here the whole tax category element is removed, and the amount must be 20000, as it is
        ' for category 2.
        Dim session As New User("PDF", "E", User.Order("<諸費用_販売価格_課税区分>1</諸費用_販売価格_課税区分>", ""))
        Dim text As String = Shown(session.Run())
        Assert.Empty(session.Messages)
        Assert.Contains("販売諸費用金額13: 20000", text)
    End Sub

    <Fact>
    Public Sub EJ6WithoutWarrantyKeepsTheLayoutsFields()
        Dim session As New User("PDF", "EJ6", User.Order("<中古車保証コード>W1<", "<中古車保証コード><"))
        Dim text As String = Shown(session.Run())
        Assert.StartsWith("rptCYUMON_A4view_EJ6.rpt", text)
        Assert.Contains("販売諸費用名称13: """"", text)
        Assert.Contains("販売諸費用金額13: 0", text)
        ' The engine stub adds any formula field the program assigns, so E_MAIL_First staying
        ' absent shows that none was set for the EJ6 layout.
        Assert.DoesNotContain("E_MAIL_First", text)
    End Sub

    <Fact>
    Public Sub MissingLayoutNamesItsPathThenTheLoadError()
        Dim session As New User("PDF", "E", User.Order("rptCYUMONview.rpt", "none.rpt"))
        Dim text As String = Shown(session.Run())
        ' The expected message joins the folder and file name with a backslash, so the message
        ' text must match that form exactly.
        Dim layout As String = Path.Combine(User.Folder, "rpt") & "\none.rpt"
        Assert.Equal(2, session.Messages.Count)
        Assert.Equal("rptファイルが見つかりません。ファイル:" & layout, session.Messages(0))
        Assert.Contains("none.rpt", session.Messages(1))
        Assert.Equal("", text)
    End Sub

    <Fact>
    Public Sub OpenFilePreviewsTheChosenFileAndSavesItsFolder()
        Dim order As String = User.Order("山田 太郎", "佐藤 花子")
        Dim session As New User("PDF", "E", "")
        Dim window As Form = session.Run(
            Sub(form) User.Click(form, "ファイルを開く"),
            Sub(dialog)
                Assert.Equal("開くファイルを選択してください", dialog.Text)
                ' The first combo box with DropDown style is taken as the dialog's editable file
                ' name entry.
                User.All(Of ComboBox)(dialog).Find(Function(box) box.DropDownStyle = ComboBoxStyle.DropDown).Text = order
                User.Click(dialog, "Open")
            End Sub)
        Assert.Contains("顧客名: 佐藤 花子", Shown(window))
        ' After opening, the chosen file's folder must be written to the config as FileDialogPath.
        Assert.Equal(Path.GetDirectoryName(order), User.Setting("FileDialogPath"))
    End Sub
End Class
