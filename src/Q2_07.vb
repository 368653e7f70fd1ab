' Grades two tasks on a workbook that has a 調査結果 sheet. Mark1 checks that B4:L19 has one
' conditional-format rule testing for values of at least 5 with a font color of 255, and that no
' rule reaches past that range. Mark2 checks that a worksheet sits immediately before 調査結果 and
' that its used range is a single cell. Results are gathered in a clsResult, and any exception
' records False.
Imports Microsoft.Office.Interop.Excel

Public Class Q2_07
    Inherits clsExcelQuest

    Protected Overrides Function Mark1() As Boolean
        Dim myResult As New clsResult

        Try
            Dim sheetValue As _Worksheet = _Excel.App.ActiveWorkbook.Sheets("調査結果")

            Dim formatsValue As FormatConditions
            formatsValue = sheetValue.Range("B4:L19").FormatConditions
            If formatsValue.Count = 1 Then
                Dim formatValue As FormatCondition = formatsValue.Item(1)
                ' A cell-value rule and a formula rule are both accepted. Either way the test is a
                ' value of at least 5.
                If formatValue.Type = XlFormatConditionType.xlCellValue Then
                    myResult.AddResult(formatValue.Formula1 = "=5")
                    myResult.AddResult(formatValue.Operator = XlFormatConditionOperator.xlGreaterEqual)
                ElseIf formatValue.Type = XlFormatConditionType.xlExpression Then
                    myResult.AddResult(formatValue.Type = XlFormatConditionType.xlExpression)
                    ' A formula rule's reference is relative to the top-left cell B4, so either
                    ' operand order is accepted.
                    myResult.AddResult(formatValue.Formula1 = "=B4>=5" Or formatValue.Formula1 = "=5<=B4")
                Else
                    myResult.AddResult(False)
                End If

                myResult.AddResult(formatValue.StopIfTrue = False)
                myResult.AddResult(CInt(formatValue.Font.Color) = 255)

                ' Columns B through L make 11 columns and rows 4 through 19 make 16 rows, which is
                ' the size of B4:L19.
                myResult.AddResult(formatValue.AppliesTo.Columns.Count = 11)
                myResult.AddResult(formatValue.AppliesTo.Rows.Count = 16)

            Else
                myResult.AddResult(False)
            End If
            ' The cells just above, below, left and right of the range must carry no rule.
            myResult.AddResult(sheetValue.Range("B3").FormatConditions.Count = 0)
            myResult.AddResult(sheetValue.Range("B20").FormatConditions.Count = 0)
            myResult.AddResult(sheetValue.Range("A4").FormatConditions.Count = 0)
            myResult.AddResult(sheetValue.Range("M19").FormatConditions.Count = 0)
        Catch ex As Exception
            myResult.AddResult(False)
        End Try
        Return myResult.IsRight
    End Function

    Protected Overrides Function Mark2() As Boolean
        Dim myResult As New clsResult

        Try
            Dim isMatch = False
            Dim workbook = _Excel.App.ActiveWorkbook
            ' A workbook with a single sheet cannot have a sheet before 調査結果, so it fails at once.
            If workbook.Sheets.Count > 1 Then
                For Each sheetValue As Worksheet In workbook.Sheets
                    ' Previous is read only after the name and type match, because AndAlso
                    ' short-circuits. For the first sheet Previous is Nothing, so no match is
                    ' made.
                    If sheetValue.Name = "調査結果" And sheetValue.Type = XlSheetType.xlWorksheet AndAlso Not IsNothing(sheetValue.Previous) Then
                        Dim preSheet As Worksheet = sheetValue.Previous
                        If preSheet.Type = XlSheetType.xlWorksheet And preSheet.UsedRange.Count = 1 Then
                            isMatch = True
                        End If
                        ' The loop stops at the first sheet named 調査結果, whether or not the sheet
                        ' before it qualified.
                        Exit For
                    End If
                Next
            Else
                myResult.AddResult(False)
            End If
            myResult.AddResult(isMatch)
        Catch ex As Exception
            myResult.AddResult(False)
        End Try
        Return myResult.IsRight
    End Function

End Class
