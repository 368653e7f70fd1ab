' Marks two tasks by reading the active workbook through Excel automation and adding each
' condition to a clsResult, which passes only if every added result is true. Mark1 checks the size
' and fill of the first shape on the "年間" sheet as a chart. Mark2 checks the header and footer
' text of the "4Q" sheet's page setup. Any exception, such as a missing sheet or a first shape
' that is not a chart, adds a single False.
Imports Allevo.Office

Public Class Q1_01
    Inherits clsExcelQuest

    Public Sub New()

    End Sub

    Protected Overrides Function Mark1() As Boolean
        Dim rs As New clsResult
        Try
            Dim sheet As Microsoft.Office.Interop.Excel._Worksheet = _Excel.App.ActiveWorkbook.Sheets.Item("年間")
            Dim chartObj As Microsoft.Office.Interop.Excel.ChartObject
            chartObj = sheet.Shapes.Item(1).OLEFormat.Object

            ' The height must fall in the narrow band 333.45 to 333.46.
            rs.AddResult(chartObj.Height >= 333.45)
            rs.AddResult(chartObj.Height <= 333.46)
            ' Two widths are accepted: 429.75 to 429.76, or exactly 396.
            rs.AddResult((chartObj.Width >= 429.75 And chartObj.Width <= 429.76) Or (chartObj.Width >= 396 And chartObj.Width <= 396))

            ' A gradient variant of 1 or more counts as a gradient fill.
            rs.AddResult(chartObj.ShapeRange.Fill.GradientVariant >= 1)
        Catch ex As Exception
            rs.AddResult(False)
        End Try
        Return rs.IsRight
    End Function

    Protected Overrides Function Mark2() As Boolean
        Dim rs As New clsResult
        Try
            Dim ps As Microsoft.Office.Interop.Excel.PageSetup = _Excel.App.ActiveWorkbook.Sheets.Item("4Q").PageSetup
            rs.AddResult(ps.LeftHeader = "")
            rs.AddResult(ps.CenterHeader = "")
            rs.AddResult(ps.RightHeader = "")
            ' Four spellings of the same bold footer pass: the &B toggle or the font-style code,
            ' each with or without a space before the text.
            rs.AddResult(ps.LeftFooter = "&B 社外秘&B" Or ps.LeftFooter = "&B社外秘&B" Or ps.LeftFooter = "&""-,太字"" 社外秘" Or ps.LeftFooter = "&""-,太字""社外秘")
            rs.AddResult(ps.CenterFooter = "&D")
            rs.AddResult(ps.RightFooter = "&P ページ")

            ' The separate first-page header and footer must all be empty.
            rs.AddResult(ps.FirstPage.LeftHeader.Text = "")
            rs.AddResult(ps.FirstPage.CenterHeader.Text = "")
            rs.AddResult(ps.FirstPage.RightHeader.Text = "")

            rs.AddResult(ps.FirstPage.LeftFooter.Text = "")
            rs.AddResult(ps.FirstPage.CenterFooter.Text = "")
            rs.AddResult(ps.FirstPage.RightFooter.Text = "")

        Catch ex As Exception
            rs.AddResult(False)
        End Try
        Return rs.IsRight
    End Function

End Class
