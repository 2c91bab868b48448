Imports System.Diagnostics
Imports System.IO
Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>Starts ReportView.exe as a user does, and closes its window with a click.</summary>
Public Class StartTests

    Private Shared Function Command(ByVal fileName As String, ByVal arguments As String) As Process
        ' The program runs from the test output folder, where it finds its config and layouts;
        ' MONO_IOMAP=all lets Mono resolve backslash paths and mismatched letter case.
        Dim info As New ProcessStartInfo(fileName, arguments) With {.WorkingDirectory = User.Folder, .UseShellExecute = False, .RedirectStandardOutput = True}
        info.EnvironmentVariables("MONO_IOMAP") = "all"
        Return Process.Start(info)
    End Function

    Private Shared Sub StartThenClickClose(ByVal argument As String)
        Dim program As Process = Command("mono", "ReportView.exe " & argument)
        Dim closed As Boolean = False
        Dim deadline As Date = Now.AddSeconds(30)
        Do Until closed OrElse Now > deadline
            ' Each pass lists every window with xwininfo, uses xdotool to click at 10,10 inside
            ' the first one named 閉じる, and then waits a second for the program to exit, for up to
            ' 30 seconds in all.
            Dim tree As String = Command("xwininfo", "-root -tree").StandardOutput.ReadToEnd()
            Dim button As Match = Regex.Match(tree, "(0x[0-9a-f]+) ""閉じる""")
            If button.Success Then Command("xdotool", "mousemove --window " & button.Groups(1).Value & " 10 10 click 1").WaitForExit()
            closed = program.WaitForExit(1000)
        Loop
        If Not closed Then program.Kill()
        Assert.True(closed, "the window did not open or 閉じる did not end the program")
    End Sub

    <Fact>
    Public Sub StartTakesAnExistingFileFallsBackToRptAndSavesTheSettings()
        Dim session As New User("PDF", "E", "")
        Dim order As String = User.Order()
        StartThenClickClose(order)
        ' The config written by User starts with empty paths, so these values come from the
        ' started program itself. The missing file on the second start must leave FileDialogPath
        ' as it was.
        Assert.Equal(User.Folder & "\rpt\", User.Setting("ExpertReportPath"))
        Assert.Equal(Path.GetDirectoryName(order), User.Setting("FileDialogPath"))
        Assert.Equal("PDF", User.Setting("PrinterName"))
        StartThenClickClose("/missing/order.rpxml")
        Assert.Equal(Path.GetDirectoryName(order), User.Setting("FileDialogPath"))
    End Sub
End Class
