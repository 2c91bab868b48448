Imports System.Collections.Generic
Imports System.IO
Imports System.Reflection
Imports System.Runtime.ExceptionServices
Imports System.Windows.Forms
Imports System.Xml

''' <summary>
''' Plays the user: shows the preview window as Main does, and a timer hands the form on top to
''' each step in turn; the messages the program shows are read and closed on the way, and the
''' window is closed when the steps are done.
''' </summary>
Public Class User
    ''' <summary>
    ''' The test output folder, which holds the program assembly, its config, example.rpxml and the
    ''' rpt layouts.
    ''' </summary>
    Public Shared ReadOnly Folder As String = Path.GetDirectoryName(GetType(clsReportViewMain).Assembly.Location)
    Public Shared ReadOnly PdfFolder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
    Public ReadOnly Messages As New List(Of String)

    ''' <summary>Writes a fresh config and sets what Main reads from it.</summary>
    Public Sub New(ByVal printer As String, ByVal reportType As String, ByVal orderFile As String)
        ' Overwrites the config for each test with empty ExpertReportPath and FileDialogPath. The
        ' shared fields are also set directly, because Run shows the window in this process
        ' without Main.
        File.WriteAllText(Path.Combine(Folder, "ReportView.exe.config"), "<configuration><appSettings>" &
            "<add key=""ExpertReportPath"" value="""" /><add key=""PrinterName"" value=""" & printer & """ />" &
            "<add key=""FileDialogPath"" value="""" /><add key=""ReportType"" value=""" & reportType & """ /></appSettings></configuration>")
        clsReportViewMain.strExpertReportPath = Path.Combine(Folder, "rpt")
        clsReportViewMain.strPrinterName = printer
        clsReportViewMain.strReportType = reportType
        clsReportViewMain.strXMLFileName = orderFile
        clsReportViewMain.strFileDialogPath = ""
    End Sub

    ''' <summary>The example order with each (old, new) pair replaced, written to a new file.</summary>
    Public Shared Function Order(ParamArray replacements() As String) As String
        Dim text As String = File.ReadAllText(Path.Combine(Folder, "example.rpxml"))
        ' Arguments are (old, new) pairs, and every occurrence is replaced, with each pair seeing
        ' the results of earlier ones. An odd count throws IndexOutOfRangeException on the last
        ' string, and no arguments return an unchanged copy.
        For i As Integer = 0 To replacements.Length - 1 Step 2
            text = text.Replace(replacements(i), replacements(i + 1))
        Next
        ' Each call gets its own GUID-named folder, so the file name stays order.rpxml while its
        ' folder is unique.
        Dim fileName As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"), "order.rpxml")
        Directory.CreateDirectory(Path.GetDirectoryName(fileName))
        File.WriteAllText(fileName, text)
        Return fileName
    End Function

    Public Function Run(ParamArray steps() As Action(Of Form)) As frmReportsView
        Dim pending As New Queue(Of Action(Of Form))(steps)
        Dim failure As ExceptionDispatchInfo = Nothing
        ' The WinForms timer ticks on the UI thread, so it keeps firing inside the message loop of
        ' ShowDialog and of any dialog a step opens.
        Dim timer As New Timer With {.Interval = 300}
        AddHandler timer.Tick,
            Sub()
                If Application.OpenForms.Count = 0 Then Return
                Dim top As Form = Application.OpenForms(Application.OpenForms.Count - 1)
                If top.GetType().Name = "MessageBoxForm" Then
                    ' The last opened form counts as the top one. The text is read from Mono's
                    ' private msgbox_text field by reflection, so this depends on that internal
                    ' name.
                    Messages.Add(CStr(top.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(top)))
                    top.Close()
                ElseIf pending.Count > 0 AndAlso failure Is Nothing Then
                    Dim [step] As Action(Of Form) = pending.Dequeue()
                    ' Run outside the tick, so that a dialog the step opens is answered by the next.
                    top.BeginInvoke(Sub()
                                        Try
                                            [step](top)
                                        Catch ex As Exception
                                            ' Capturing keeps the exception from escaping the
                                            ' message loop. It is rethrown with its stack once
                                            ' ShowDialog returns, and no further step runs.
                                            failure = ExceptionDispatchInfo.Capture(ex)
                                        End Try
                                    End Sub)
                Else
                    ' With no steps left, or after a failure, each tick closes the top form,
                    ' working down until the preview window closes and ShowDialog returns.
                    top.Close()
                End If
            End Sub
        Dim window As New frmReportsView
        timer.Start()
        window.ShowDialog()
        timer.Stop()
        If failure IsNot Nothing Then failure.Throw()
        Return window
    End Function

    Public Shared Function Find(Of T As Control)(ByVal form As Form, ByVal name As String) As T
        ' Searches nested controls and casts the first match; a missing name throws
        ' IndexOutOfRangeException, and a wrong type throws InvalidCastException.
        Return CType(form.Controls.Find(name, True)(0), T)
    End Function

    Public Shared Sub Click(ByVal form As Form, ByVal text As String)
        For Each button As Button In All(Of Button)(form)
            If button.Text = text Then button.PerformClick() : Return
        Next
        Throw New InvalidOperationException("No button " & text & " on " & form.Text)
    End Sub

    ''' <summary>
    ''' Works depth-first, listing each control before its own children in Controls order, which
    ''' callers rely on when they take index 0.
    ''' </summary>
    Public Shared Function All(Of T As Control)(ByVal parent As Control) As List(Of T)
        Dim found As New List(Of T)
        For Each child As Control In parent.Controls
            If TypeOf child Is T Then found.Add(CType(child, T))
            found.AddRange(All(Of T)(child))
        Next
        Return found
    End Function

    Public Shared Function Setting(ByVal key As String) As String
        Dim doc As New XmlDocument
        doc.Load(Path.Combine(Folder, "ReportView.exe.config"))
        ' Rereads the config from disk on each call. A key with no add element makes
        ' SelectSingleNode return Nothing, so .Value throws NullReferenceException.
        Return doc.SelectSingleNode("//add[@key='" & key & "']/@value").Value
    End Function
End Class
