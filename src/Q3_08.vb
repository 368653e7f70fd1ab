' Grades three steps on the first worksheet of the active workbook: header formatting and
' captions, print titles, and first-page headers and footers. Each method collects per-check
' Booleans in a clsResult and returns its IsRight, recording False if Excel throws.
Imports Microsoft.Office.Interop

Public Class Q3_08
    Inherits clsExcelQuest

    Protected Overrides Function Mark1() As Boolean
        Dim r As New clsResult
        Try
            With CType(_Excel.App.ActiveWorkbook.Sheets(1), Excel._Worksheet)
                ' Each header cell from B3 through I3 is compared with A3 by CompRange under
                ' CompRangeStatuses.All, and its caption is checked right after.
                r.AddResult(CompRange(.[Range]("A3"), .[Range]("B3"), CompRangeStatuses.All))
                r.AddResult(.[Range]("B3").Text = "沿線")
                r.AddResult(CompRange(.[Range]("A3"), .[Range]("C3"), CompRangeStatuses.All))
                r.AddResult(.[Range]("C3").Text = "最寄駅")
                r.AddResult(CompRange(.[Range]("A3"), .[Range]("D3"), CompRangeStatuses.All))
                r.AddResult(.[Range]("D3").Text = "徒歩")
                r.AddResult(CompRange(.[Range]("A3"), .[Range]("E3"), CompRangeStatuses.All))
                r.AddResult(.[Range]("E3").Text = "種別")
                r.AddResult(CompRange(.[Range]("A3"), .[Range]("F3"), CompRangeStatuses.All))
                r.AddResult(.[Range]("F3").Text = "専有面積（㎡）")
                r.AddResult(CompRange(.[Range]("A3"), .[Range]("G3"), CompRangeStatuses.All))
                r.AddResult(.[Range]("G3").Text = "家賃")
                r.AddResult(CompRange(.[Range]("A3"), .[Range]("H3"), CompRangeStatuses.All))
                r.AddResult(.[Range]("H3").Text = "保証金")
                r.AddResult(CompRange(.[Range]("A3"), .[Range]("I3"), CompRangeStatuses.All))
                r.AddResult(.[Range]("I3").Text = "築年数")

                ' These inverse checks bound the copied formatting: A4, the first data row, and
                ' J3, one column past the header, must not match A3, and J3 must stay empty.
                r.AddResult(Not CompRange(.[Range]("A3"), .[Range]("A4"), CompRangeStatuses.All))
                r.AddResult(.[Range]("A4").Text = "1")

                r.AddResult(Not CompRange(.[Range]("A3"), .[Range]("J3"), CompRangeStatuses.All))
                r.AddResult(.[Range]("J3").Text = "")
    
            End With
        Catch ex As Exception
            r.AddResult(False)
        End Try
        Return r.IsRight
    End Function

    Protected Overrides Function Mark2() As Boolean
        Dim r As New clsResult
        Try
            ' Rows 1 to 3 repeat on every printed page, given as the absolute row reference that
            ' Excel stores.
            r.AddResult(CType(_Excel.App.ActiveWorkbook.Sheets(1), Excel._Worksheet).PageSetup.PrintTitleRows = "$1:$3")
            ' An empty string means no repeating columns were set.
            r.AddResult(CType(_Excel.App.ActiveWorkbook.Sheets(1), Excel._Worksheet).PageSetup.PrintTitleColumns = "")

        Catch ex As Exception
            r.AddResult(False)
        End Try
        Return r.IsRight
    End Function

    Protected Overrides Function Mark3() As Boolean
        Dim r As New clsResult
        Try
            With CType(_Excel.App.ActiveWorkbook.Sheets(1), Excel._Worksheet).PageSetup
                ' The first page must have its own header and footer, while every regular section
                ' stays blank.
                r.AddResult(.DifferentFirstPageHeaderFooter)
                r.AddResult(.LeftHeader = "")
                r.AddResult(.CenterHeader = "")
                r.AddResult(.RightHeader = "")
                r.AddResult(.LeftFooter = "")
                r.AddResult(.CenterFooter = "")
                r.AddResult(.RightFooter = "")

                r.AddResult(.FirstPage.LeftHeader.Text = "")
                r.AddResult(.FirstPage.CenterHeader.Text = "")
                ' &D is the header code that Excel replaces with the current date when printing,
                ' so only the first page's right header shows a date.
                r.AddResult(.FirstPage.RightHeader.Text = "&D")
                r.AddResult(.FirstPage.LeftFooter.Text = "")
                r.AddResult(.FirstPage.CenterFooter.Text = "")
                r.AddResult(.FirstPage.RightFooter.Text = "")
            End With
        Catch ex As Exception
            r.AddResult(False)
        End Try
        Return r.IsRight
    End Function


End Class
