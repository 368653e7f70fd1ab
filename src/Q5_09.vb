' Grades a worksheet exercise on the first sheet of the active workbook through Excel interop.
' Each Mark function adds Boolean checks to a clsResult and returns its IsRight value. The formula
' part takes an accepted pattern from one sample cell and then requires that same pattern down the
' column. The formatting part walks the conditional-format rules of one range, and the data part
' compares displayed text along a stepping diagonal. An exception inside a part is caught and
' recorded as one False result, which fails that part without stopping grading.
Imports Microsoft.Office.Interop.Excel

''' <summary>
''' 5_9 条件付き書式(1)
''' </summary>
Public Class Q5_09
    Inherits clsExcelQuest

    Protected Overrides Function Mark1() As Boolean
        Dim objResult As New clsResult

        Try
            ' シートを参照する
            Dim sheet As _Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)
            ' Stays 0 when F4 matches none of the four accepted texts, which cover a percent or
            ' decimal rate with or without $ on the column; the part then fails with a single
            ' False.
            Dim intFormulaType As Integer
            intFormulaType = 0

            If sheet.Range("F4").Formula = "=E4+E4*5%" Then
                intFormulaType = 1
            ElseIf sheet.Range("F4").Formula = "=$E4+$E4*5%" Then
                intFormulaType = 2
            ElseIf sheet.Range("F4").Formula = "=E4+E4*0.05" Then
                intFormulaType = 3
            ElseIf sheet.Range("F4").Formula = "=$E4+$E4*0.05" Then
                intFormulaType = 4
            End If

            If intFormulaType > 0 Then
                ' Each row from 5 to 22 must hold the form chosen by F4, built by GetRangeString
                ' from column numbers 6 and 5. The True argument is passed only for types 2 and 4,
                ' whose F4 text anchors the column with $, so rows that mix forms fail.
                For intLoop = 5 To 22
                    Select Case intFormulaType
                        Case 1
                            objResult.AddResult(sheet.Range(clsExcelQuest.GetRangeString(6, intLoop)).Formula = "=" & clsExcelQuest.GetRangeString(5, intLoop) & _
                                                                                                        "+" & clsExcelQuest.GetRangeString(5, intLoop) & "*5%")
                        Case 2
                            objResult.AddResult(sheet.Range(clsExcelQuest.GetRangeString(6, intLoop)).Formula = "=" & clsExcelQuest.GetRangeString(5, intLoop, True) & _
                                                                                                        "+" & clsExcelQuest.GetRangeString(5, intLoop, True) & "*5%")
                        Case 3
                            objResult.AddResult(sheet.Range(clsExcelQuest.GetRangeString(6, intLoop)).Formula = "=" & clsExcelQuest.GetRangeString(5, intLoop) & _
                                                                                                        "+" & clsExcelQuest.GetRangeString(5, intLoop) & "*0.05")
                        Case 4
                            objResult.AddResult(sheet.Range(clsExcelQuest.GetRangeString(6, intLoop)).Formula = "=" & clsExcelQuest.GetRangeString(5, intLoop, True) & _
                                                                                                        "+" & clsExcelQuest.GetRangeString(5, intLoop, True) & "*0.05")
                    End Select
                Next intLoop

                ' F3, F23 and E4 must not begin with "=", so a formula copied above or below rows
                ' 4 to 22, or into the E column, fails; G22 must still hold its own subtraction.
                objResult.AddResult(clsOfficeQuest.BeginWith(sheet.Range("F3").Formula, "=") = False)
                objResult.AddResult(clsOfficeQuest.BeginWith(sheet.Range("F23").Formula, "=") = False)
                objResult.AddResult(clsOfficeQuest.BeginWith(sheet.Range("E4").Formula, "=") = False)
                objResult.AddResult(sheet.Range("G22").Formula = "=E22-D22")
            Else
                objResult.AddResult(False)
            End If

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
            Dim fc As Microsoft.Office.Interop.Excel.FormatCondition
            Dim boolRenzokuFlag As Boolean
            boolRenzokuFlag = False

            For Each fc In sheet.Range("I4:I22").FormatConditions
                If (fc.Formula1 = "=$H4") Or (fc.Formula1 = "=H4") Then
                    objResult.AddResult(fc.Type = Microsoft.Office.Interop.Excel.XlFormatConditionType.xlCellValue)
                    objResult.AddResult(fc.Operator = Microsoft.Office.Interop.Excel.XlFormatConditionOperator.xlLess)
                    ' Either of two fixed font colour values passes for the cell-value rule, while
                    ' the expression rule accepts only the first one.
                    objResult.AddResult((fc.Font.Color = 255) Or (fc.Font.Color = 393372))
                    objResult.AddResult(fc.StopIfTrue = False)
                    boolRenzokuFlag = True
                ElseIf (fc.Formula1 = "=$H4>$I4") Or (fc.Formula1 = "=H4>I4") _
                    Or (fc.Formula1 = "=$I4<$H4") Or (fc.Formula1 = "=I4<H4") Then

                    objResult.AddResult(fc.Type = Microsoft.Office.Interop.Excel.XlFormatConditionType.xlExpression)
                    objResult.AddResult(fc.Font.Color = 255)
                    objResult.AddResult(fc.StopIfTrue = False)
                    boolRenzokuFlag = True
                End If

                ' Runs for every rule, matched or not, so each rule must span one column and 19
                ' rows, the size of I4:I22.
                objResult.AddResult(fc.AppliesTo.Columns.Count = 1)
                objResult.AddResult(fc.AppliesTo.Rows.Count = 19)
            Next

            ' False when no rule matched either shape, including when the range has no rules at
            ' all.
            objResult.AddResult(boolRenzokuFlag)
            ' Neighbouring columns and the rows just outside the block must carry no rules, so a
            ' rule applied to too wide a range fails.
            objResult.AddResult(sheet.Range("H4:H22").FormatConditions.Count = 0)
            objResult.AddResult(sheet.Range("J4:J22").FormatConditions.Count = 0)
            objResult.AddResult(sheet.Range("I3").FormatConditions.Count = 0)
            objResult.AddResult(sheet.Range("I23").FormatConditions.Count = 0)

        Catch ex As Exception
            objResult.AddResult(False)
        End Try

        Return objResult.IsRight

    End Function

    Protected Overrides Function Mark3() As Boolean
        Dim objResult As New clsResult

        Try
            Dim sheet As _Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)
            Dim strMeiyou(19) As String

            strMeiyou(0) = "型番"
            strMeiyou(1) = "食器洗浄乾燥機CR"
            strMeiyou(2) = "食器乾燥器"
            strMeiyou(3) = "13,500"
            strMeiyou(4) = "15,800"
            strMeiyou(5) = ""
            strMeiyou(6) = "3,900"
            strMeiyou(7) = "60"
            strMeiyou(8) = "56"
            strMeiyou(9) = "1012"
            strMeiyou(10) = "電子レンジAD"
            strMeiyou(11) = "レンジ"
            strMeiyou(12) = "20,500"
            strMeiyou(13) = "28,000"
            strMeiyou(14) = ""
            strMeiyou(15) = "3,000"
            strMeiyou(16) = "30"
            strMeiyou(17) = "53"
            strMeiyou(18) = "1040"
            strMeiyou(19) = "炊飯ジャーPS"

            For intLoop As Integer = 0 To strMeiyou.Length - 1
                ' Index i is checked at row i + 3 and column (i Mod 9) + 1, a diagonal that wraps
                ' every nine: index 0 is A3, 8 is I11, 9 is A12 and 19 is B22. Indexes 5 and 14
                ' fall in column 6 and are skipped, so their empty entries are never compared.
                ' Text is compared as displayed, so separators must match.
                If (intLoop Mod 9) <> 5 Then
                    objResult.AddResult(sheet.Cells(intLoop + 3, intLoop Mod 9 + 1).Text = strMeiyou(intLoop))
                End If
            Next intLoop

        Catch ex As Exception
            objResult.AddResult(False)
        End Try

        Return objResult.IsRight

    End Function


End Class
