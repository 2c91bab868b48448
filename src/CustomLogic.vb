' Fills the thirteenth sales-expense name and amount formulas of a loaded report from one data
' row, but only when that row has a used-car warranty code.
Imports CrystalDecisions.CrystalReports.Engine

Public Class CustomLogic

    ''' <summary>
    ''' Returns an empty string when the column is absent, so a missing column reads as blank.
    ''' </summary>
    Private Function getRowItem(ByVal row As DataRow, ByVal columnName As String) As String
        Dim ret As String = ""
        If row.Table.Columns.Contains(columnName) Then
            ret = row.Item(columnName)
        End If
        Return ret

    End Function

    Public Sub process(ByVal rpt As ReportDocument, ByVal row As DataRow)

        '中古車保証の不具合対応のため
        If getRowItem(row, "中古車保証コード") <> "" Then
            ' The double quotes make the formula a string literal.
            rpt.DataDefinition.FormulaFields("販売諸費用名称13").Text = """" & getRowItem(row, "中古車保証名称") & """"
            ' Value 1 picks the tax-included amount; a blank or missing value picks the tax-excluded one.
            If getRowItem(row, "諸費用_販売価格_課税区分") <> "" AndAlso CDbl(getRowItem(row, "諸費用_販売価格_課税区分")) = 1 Then
                rpt.DataDefinition.FormulaFields("販売諸費用金額13").Text = getRowItem(row, "中古車保証_金額_税込")
            Else
                rpt.DataDefinition.FormulaFields("販売諸費用金額13").Text = getRowItem(row, "中古車保証_金額_税抜")
            End If

        End If


    End Sub

End Class
