' Stand-in for the Crystal Reports viewer control: it shows the report rendered as plain text.
Imports CrystalDecisions.CrystalReports.Engine

Namespace Windows.Forms

    Public Class CrystalReportViewer
        Inherits Global.System.Windows.Forms.TextBox

        Private source As Object
        Public Property ActiveViewIndex As Integer
        Public Property DisplayGroupTree As Boolean
        Public Property ShowCloseButton As Boolean
        Public Property ShowExportButton As Boolean
        Public Property ShowGotoPageButton As Boolean
        Public Property ShowGroupTreeButton As Boolean
        Public Property ShowPrintButton As Boolean
        Public Property ShowRefreshButton As Boolean
        Public Property ShowTextSearchButton As Boolean

        Public Sub New()
            Multiline = True
            [ReadOnly] = True
            WordWrap = False
            TabStop = False
            ScrollBars = Global.System.Windows.Forms.ScrollBars.Both
        End Sub

        ''' <summary>Setting Nothing clears the shown report.</summary>
        Public Property ReportSource As Object
            Get
                Return source
            End Get
            Set(ByVal value As Object)
                source = value
                If value Is Nothing Then Text = ""
            End Set
        End Property

        ''' <summary>The text view has one size.</summary>
        Public Sub Zoom(ByVal zoomLevel As Integer)
        End Sub

        Public Sub RefreshReport()
            ' Only a ReportDocument source renders here, and any other source fails the cast; the
            ' real viewer also accepts a report file path.
            Text = String.Join(Global.System.Environment.NewLine, CType(source, ReportDocument).Render())
            SelectionStart = 0
            ScrollToCaret()
        End Sub
    End Class

End Namespace
