' Sets up and launches the report viewer. Main loads four settings from the application config
' into public shared fields and takes the XML file to open from the first command-line argument.
' It then falls back to an rpt folder beside the executable when the configured report path is
' missing. Next, setAppSetting writes the resolved values back to the config file, and only then
' is the viewer form shown modally. setAppSetting must run after these fields are final, since it
' saves whatever they hold.
Imports System
Imports System.IO
Imports System.Xml
Imports System.Reflection

Public Class clsReportViewMain
    Public Shared strXMLFileName As String = ""
    Public Shared strExpertReportPath As String
    Public Shared strPrinterName As String
    Public Shared strFileDialogPath As String
    Public Shared strReportType As String

    <STAThread()> Public Shared Sub Main()
        Dim objAssembly As Assembly = Assembly.GetExecutingAssembly()
        strExpertReportPath = System.Configuration.ConfigurationSettings.AppSettings("ExpertReportPath")
        strPrinterName = System.Configuration.ConfigurationSettings.AppSettings("PrinterName")
        strFileDialogPath = System.Configuration.ConfigurationSettings.AppSettings("FileDialogPath")
        strReportType = System.Configuration.ConfigurationSettings.AppSettings("ReportType")

        Dim argsv() As String
        ' Element 0 is the program itself, so the first user argument is index 1; a path that does
        ' not exist is silently ignored.
        argsv = System.Environment.GetCommandLineArgs()
        Try
            If argsv.Length > 1 Then
                If System.IO.File.Exists(argsv(1)) Then
                    strXMLFileName = argsv(1)
                    strFileDialogPath = Path.GetDirectoryName(strXMLFileName)
                End If
            End If
            ' Example: a configured folder that no longer exists is cleared here, then replaced
            ' below with the executable's folder plus "\rpt\".
            If strExpertReportPath <> "" Then
                If Not Directory.Exists(strExpertReportPath) Then
                    strExpertReportPath = ""
                End If
            End If
            If strExpertReportPath = "" Then
                strExpertReportPath = Path.GetDirectoryName(objAssembly.Location) + "\rpt\"
            End If
            ' Saving now makes the fallback report path and the XML file's folder the stored
            ' defaults for the next run.
            setAppSetting()
            Dim frmReportsView As New frmReportsView()
            frmReportsView.ShowDialog()
            frmReportsView.Dispose()
        Catch ex As Exception
            ' Any failure, including in setAppSetting's caller chain, ends Main here, so the form
            ' may never open.
            MsgBox(ex.Message)
        End Try

    End Sub


    Public Shared Sub setAppSetting()
        Try
            Dim objAssembly As Assembly = Assembly.GetExecutingAssembly()
            Dim sPath As String = objAssembly.Location
            Dim sFilePath As String = Path.GetDirectoryName(sPath)
            Dim file As New System.IO.FileInfo(sFilePath + "\ReportView.exe.config")
            Dim doc As New XmlDocument
            Dim parentNode As XmlNode
            doc.Load(file.FullName)

            ' Only add elements are considered; keys other than these four are left unchanged, and
            ' missing keys are not created.
            For Each parentNode In doc("configuration")("appSettings")
                If parentNode.Name = "add" Then
                    If parentNode.Attributes.GetNamedItem("key").Value = "ExpertReportPath" Then
                        parentNode.Attributes.GetNamedItem("value").Value = strExpertReportPath
                    End If
                    If parentNode.Attributes.GetNamedItem("key").Value = "PrinterName" Then
                        parentNode.Attributes.GetNamedItem("value").Value = strPrinterName
                    End If
                    If parentNode.Attributes.GetNamedItem("key").Value = "FileDialogPath" Then
                        parentNode.Attributes.GetNamedItem("value").Value = strFileDialogPath
                    End If
                    If parentNode.Attributes.GetNamedItem("key").Value = "ReportType" Then
                        parentNode.Attributes.GetNamedItem("value").Value = strReportType
                    End If
                End If
            Next
            doc.Save(file.FullName)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
End Class
