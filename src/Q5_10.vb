' Grades merge, alignment and conditional-format settings on the first sheet of the active
' workbook, adding Boolean checks to a clsResult and returning its IsRight value. The checks
' assert both the required setting and its absence in neighbouring cells, so formatting applied to
' too wide or too narrow a range fails. Any exception is caught and recorded as a single False.
Imports Microsoft.Office.Interop.Excel

Public Class Q5_10
    Inherits clsExcelQuest

    Protected Overrides Function Mark1() As Boolean
        Dim objResult As New clsResult

        Try
            ' シートを参照する
            Dim sheet As _Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)

            ' A1 and B1 must stay unmerged with general alignment while C1 must be merged, so a
            ' merge reaching into A or B fails.
            objResult.AddResult(sheet.Range("A1").MergeCells = False)
            objResult.AddResult(sheet.Range("A1").HorizontalAlignment() = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignGeneral)
            objResult.AddResult(sheet.Range("B1").MergeCells = False)
            objResult.AddResult(sheet.Range("B1").HorizontalAlignment() = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignGeneral)
            objResult.AddResult(sheet.Range("C1").MergeCells = True)

        Catch ex As Exception
            objResult.AddResult(False)
        End Try

        Return objResult.IsRight

    End Function

    Protected Overrides Function Mark2() As Boolean
        Dim objResult As New clsResult

        Try
            ' シートを参照する
            Dim sheet As _Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)

            ' Center-across-selection must cover exactly F3:G3: rows 2 and 4 keep general
            ' alignment, and E3 and H3 must not use it.
            objResult.AddResult(sheet.Range("F3:G3").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenterAcrossSelection)
            objResult.AddResult(sheet.Range("F2:G2").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignGeneral)
            objResult.AddResult(sheet.Range("F4:G4").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignGeneral)
            objResult.AddResult((sheet.Range("E3").HorizontalAlignment <> Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenterAcrossSelection))
            objResult.AddResult((sheet.Range("H3").HorizontalAlignment <> Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenterAcrossSelection))

        Catch ex As Exception
            objResult.AddResult(False)
        End Try

        Return objResult.IsRight

    End Function

    Protected Overrides Function Mark3() As Boolean
        Dim objResult As New clsResult

        Try
            Dim wb As Microsoft.Office.Interop.Excel.Workbook = _Excel.App.ActiveWorkbook
            Dim ws As Microsoft.Office.Interop.Excel.Worksheet
            Dim wsa As Microsoft.Office.Interop.Excel.Worksheet
            ws = wb.Sheets(1)
            wsa = wb.ActiveSheet
            ' Sheet 1 is activated when another sheet is active, and the sheet that was active is
            ' reactivated at the end of the Try block.
            If Not ws.Equals(wsa) Then ws.Activate()

            If ws.Range("C4:C43").FormatConditions.Count = 1 Then
                Dim fc As Microsoft.Office.Interop.Excel.AboveAverage
                ' The cast to AboveAverage throws for a rule of another kind, and the Catch turns
                ' that into a failed result.
                fc = ws.Range("C4:C43").FormatConditions.Item(1)

                objResult.AddResult(fc.Type = Microsoft.Office.Interop.Excel.XlFormatConditionType.xlAboveAverageCondition)
                ' A below-average or equal-or-above rule fails.
                objResult.AddResult(fc.AboveBelow = Microsoft.Office.Interop.Excel.XlAboveBelow.xlAboveAverage)
                objResult.AddResult(fc.Interior.Color = 13551615)
                objResult.AddResult(fc.Font.Color = 393372)
                ' CInt rounds half to even, so any tint from -0.5 to 0.5 passes: 0.4 gives 0,
                ' while 0.6 gives 1 and fails.
                objResult.AddResult(CInt(fc.Interior.TintAndShade) = 0)
                objResult.AddResult((fc.StopIfTrue = False))
                objResult.AddResult(fc.AppliesTo.Columns.Count = 1)
                ' Forty rows in one column is exactly C4:C43.
                objResult.AddResult(fc.AppliesTo.Rows.Count = 40)
            Else
                objResult.AddResult(False)
            End If

            ' Columns B and D and the cells just above and below the block must carry no rules.
            objResult.AddResult(ws.Range("B4:B43").FormatConditions.Count = 0)
            objResult.AddResult(ws.Range("D4:D43").FormatConditions.Count = 0)
            objResult.AddResult(ws.Range("C3").FormatConditions.Count = 0)
            objResult.AddResult(ws.Range("C44").FormatConditions.Count = 0)

            If Not ws.Equals(wsa) Then wsa.Activate()

        Catch ex As Exception
            objResult.AddResult(False)
        End Try

        Return objResult.IsRight

    End Function

End Class
