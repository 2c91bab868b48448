Imports System.Diagnostics
Imports System.IO
Imports System.Linq
Imports System.Windows.Forms
Imports CrystalDecisions.Windows.Forms
Imports Xunit

Public Class SettingsAndPrintTests

    <Fact>
    Public Sub SettingsAtStartAskForPrinterAndTypeThenApplySavesAndClearsThePreview()
        ' An empty printer and type make the program open its settings window first. Each step
        ' below receives the top form in turn, and message boxes in between are recorded rather
        ' than handed to a step.
        Dim session As New User("", "", User.Order())
        Dim previewed As String = ""
        Dim window As Form = session.Run(
            Sub(settings) User.Click(settings, "閉じる"),
            Sub(settings) User.Click(settings, "適用"),
            Sub(settings)
                User.Find(Of ListBox)(settings, "lstPrinterName").SelectedItem = "PDF"
                User.Click(settings, "適用")
            End Sub,
            Sub(settings)
                User.Find(Of RadioButton)(settings, "rdoReportTypeR").Checked = True
                User.Click(settings, "適用")
            End Sub,
            Sub(form)
                previewed = User.Find(Of CrystalReportViewer)(form, "crvPreview").Text
                User.Click(form, "プリンタ設定")
            End Sub,
            Sub(settings)
                Assert.Equal("PDF", User.Find(Of Label)(settings, "lblPrintName").Text)
                User.Find(Of RadioButton)(settings, "rdoReportTypeEJ4").Checked = True
                User.Click(settings, "適用")
            End Sub)
        ' Exactly two messages may appear across all steps, with the printer prompt before the
        ' paper type prompt.
        Assert.Equal({"使用するプリンターを設定してください。", "使用する用紙タイプを設定してください。"}, session.Messages)
        Assert.Contains("新帳票: 0", previewed)
        ' Applying the EJ4 type from the settings must leave the preview empty, and both choices
        ' must be saved to the config.
        Assert.Equal("", User.Find(Of CrystalReportViewer)(window, "crvPreview").Text)
        Assert.Equal("PDF", User.Setting("PrinterName"))
        Assert.Equal("EJ4", User.Setting("ReportType"))
    End Sub

    Private Shared Function Pdfs() As String()
        ' Lists the files in the PDF output folder, or nothing when that folder does not exist
        ' yet.
        Return If(Directory.Exists(User.PdfFolder), Directory.GetFiles(User.PdfFolder), {})
    End Function

    Private Shared Function PrintThenAnswer(ByVal answer As String, ByVal order As String) As String()
        Dim before As String() = Pdfs()
        Dim session As New User("PDF", "EJ6", order)
        Dim window As Form = session.Run(
            Sub(form) User.Click(form, "印刷"),
            Sub(dialog)
                Assert.Equal("PDF", User.All(Of ComboBox)(dialog)(0).Text)
                Assert.Equal(2D, User.All(Of NumericUpDown)(dialog)(0).Value)
                User.Click(dialog, answer)
            End Sub)
        Assert.Equal(DialogResult.OK, window.DialogResult)
        ' Polls once a second for a new file, for up to 60 seconds after OK and 5 after Cancel.
        ' The extra second of sleep gives the file time to be finished before pdftotext reads it.
        Dim deadline As Date = Now.AddSeconds(If(answer = "OK", 60, 5))
        Do While Now < deadline
            Threading.Thread.Sleep(1000)
            Dim printed As String() = Pdfs().Except(before).ToArray()
            If printed.Length > 0 Then
                Threading.Thread.Sleep(1000)
                Dim text As New ProcessStartInfo("pdftotext", """" & printed(0) & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True}
                ' pdftotext ends each page with a form feed, so two printed pages split into three
                ' pieces, the last one empty.
                Return Process.Start(text).StandardOutput.ReadToEnd().Split(ChrW(12))
            End If
        Loop
        Return {}
    End Function

    <Fact>
    Public Sub PrintOKPrintsPrintCountCopiesOfThePrintLayout()
        Dim pages As String() = PrintThenAnswer("OK", User.Order())
        ' Two copies from the print dialog give three pieces; pages(1) is the second copy, which
        ' must use the print layout rather than the view layout.
        Assert.Equal(3, pages.Length)
        Assert.StartsWith("rptCYUMON_A4print_EJ6.rpt", pages(1))
        Assert.Contains("顧客名: 山田 太郎", pages(1))
        Assert.Contains("販売諸費用金額13: 22000", pages(1))
    End Sub

    <Fact>
    Public Sub PrintCancelPrintsNothing()
        Assert.Empty(PrintThenAnswer("Cancel", User.Order()))
    End Sub

    <Fact>
    Public Sub PrintWithNothingPreviewedDoesNothing()
        Dim session As New User("PDF", "E", "")
        Dim window As Form = session.Run(
            Sub(form) User.Click(form, "印刷"),
            Sub(form) Assert.IsType(Of frmReportsView)(form))
        ' Without an order, Print must open no dialog, and the timer's closing of the window then
        ' leaves DialogResult as Cancel.
        Assert.Equal(DialogResult.Cancel, window.DialogResult)
    End Sub
End Class
