' Grades the formatting of two sheets. Mark1 compares sheet 11月 against column widths, displayed
' cell text, fill colours of row bands, borders and fonts. Mark2 requires particular header codes
' and empty footers in the page setup of sheet 10月. Widths, texts and colours are compared
' exactly. An exception, for example from a missing sheet or an unconvertible property value,
' turns the step into a failure.
Imports Microsoft.Office
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices.Marshal
Imports System.Reflection.Missing
Imports System.Drawing.Color


Public Class Q3_02
Inherits clsExcelQuest

    Protected Overrides Function Mark1() As Boolean
        Dim r As New clsResult
        Try
            With DirectCast(_Excel.App.ActiveWorkbook.Sheets("11月"), _Worksheet)
                ' Widths are compared in points with exact equality, so a column off by even a
                ' fraction fails.
                r.AddResult(CDbl(DirectCast(.Columns("A"), Range).Width) = 35.25)
                r.AddResult(CDbl(DirectCast(.Columns("B"), Range).Width) = 104.25)
                r.AddResult(CDbl(DirectCast(.Columns("C"), Range).Width) = 75.75)
                r.AddResult(CDbl(DirectCast(.Columns("D"), Range).Width) = 75.75)
                r.AddResult(CDbl(DirectCast(.Columns("E"), Range).Width) = 99D)
                r.AddResult(CDbl(DirectCast(.Columns("F"), Range).Width) = 90D)
                r.AddResult(CDbl(DirectCast(.Columns("G"), Range).Width) = 54D)

                ' Text returns what the cell displays, so number formats matter: E5, F6, E11 and
                ' F12 must show "0", and the blank cells listed must display nothing.
                r.AddResult(CStr(.Range("A1").Text) = "海外航空券優待価格表（11月分）")
                r.AddResult(CStr(.Range("B2").Text) = "")
                r.AddResult(CStr(.Range("C3").Text) = "標準価格")
                r.AddResult(CStr(.Range("D4").Text) = "")
                r.AddResult(CStr(.Range("E5").Text) = "0")
                r.AddResult(CStr(.Range("F6").Text) = "0")
                r.AddResult(CStr(.Range("A7").Text) = "")
                r.AddResult(CStr(.Range("B8").Text) = "")
                r.AddResult(CStr(.Range("C9").Text) = "")
                r.AddResult(CStr(.Range("D10").Text) = "")
                r.AddResult(CStr(.Range("E11").Text) = "0")
                r.AddResult(CStr(.Range("F12").Text) = "0")
                r.AddResult(CStr(.Range("A13").Text) = "")
                r.AddResult(CStr(.Range("E1").Text) = "11月1日現在")
                r.AddResult(CStr(.Range("F1").Text) = "1$ = 95.00円")

                ' For a multi-cell range, Interior.Color is a single value only when every cell
                ' shares it. Mixed fills return a null that CInt cannot convert, so the Catch
                ' fails the step.
                r.AddResult(CInt(.Range("A1:F2").Interior.Color) = 16777215)
                r.AddResult(CInt(.Range("A3:F3").Interior.Color) = 7640481)
                r.AddResult(CInt(.Range("A4:F4").Interior.Color) = 14936812)
                r.AddResult(CInt(.Range("A5:F5").Interior.Color) = 16777215)
                r.AddResult(CInt(.Range("A12:F12").Interior.Color) = 14936812)
                r.AddResult(CInt(.Range("A13:F13").Interior.Color) = 16777215)

                ' A1 must have no border at all.
                r.AddResult(CInt(.Range("A1:A1").Borders.LineStyle) = XlLineStyle.xlLineStyleNone)
                r.AddResult(CInt(.Range("A1:A1").Borders.Color) = 0)
                r.AddResult(CInt(.Range("A1:A1").Borders.Weight) = XlBorderWeight.xlThin)

                ' Every cell in A3:F13 must carry the same thin black border.
                r.AddResult(CInt(.Range("A3:F13").Borders.LineStyle) = XlLineStyle.xlContinuous)
                r.AddResult(CInt(.Range("A3:F13").Borders.Color) = 0)
                r.AddResult(CInt(.Range("A3:F13").Borders.Weight) = XlBorderWeight.xlThin)

                ' Row 3 is the header band: it must be bold, size 10 and font colour 16777215.
                ' A4:F13 below must be regular weight, size 11 and colour 0, and both bands use
                ' the same font name.
                r.AddResult(CBool(.Range("A3:F3").Font.Bold) = True)
                r.AddResult(CDbl(.Range("A3:F3").Font.Size) = 10D)
                r.AddResult(CInt(.Range("A3:F3").Font.Color) = 16777215)
                r.AddResult(CStr(.Range("A3:F3").Font.Name) = "ＭＳ Ｐゴシック")

                r.AddResult(CBool(.Range("A4:F13").Font.Bold) = False)
                r.AddResult(CDbl(.Range("A4:F13").Font.Size) = 11D)
                r.AddResult(CInt(.Range("A4:F13").Font.Color) = 0)
                r.AddResult(CStr(.Range("A4:F13").Font.Name) = "ＭＳ Ｐゴシック")

            End With

        Catch ex As Exception
            r.AddResult(False)
        End Try
        Return r.IsRight
    End Function

    Protected Overrides Function Mark2() As Boolean
        Dim r As New clsResult

        Try
            ' Only the page setup of the 10月 sheet is read; the headers of other sheets are not
            ' checked.
            With DirectCast(_Excel.App.ActiveWorkbook.Sheets("10月"), _Worksheet).PageSetup
                r.AddResult(CompStr(.LeftHeader, "FOM出版"))
                ' &P is Excel's page-number code and &D its date code, so the centre header may be
                ' the bare page number or the number followed by ページ.
                r.AddResult(.CenterHeader = "&P ページ" Or .CenterHeader = "&P")
                r.AddResult(.RightHeader = "&D")

                r.AddResult(.LeftFooter = "")
                r.AddResult(.CenterFooter = "")
                r.AddResult(.RightFooter = "")

                ' The first-page headers and footers must also be empty, so a distinct first page
                ' that carries its own text fails.
                r.AddResult(.FirstPage.LeftHeader.Text = "")
                r.AddResult(.FirstPage.CenterHeader.Text = "")
                r.AddResult(.FirstPage.RightHeader.Text = "")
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
