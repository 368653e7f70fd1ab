' Marks two tasks on the sheet 売上表 of the active workbook: Mark1 checks the conditional formats on
' I4:I213 and C4:C213, and Mark2 checks a hyperlink in E1. Each check is added to a clsResult
' whose IsRight is returned. Any exception, such as a failed cast or a missing hyperlink, adds
' False.
Imports Microsoft.Office.Interop

Public Class Q1_18
    Inherits clsExcelQuest

    Protected Overrides Function Mark1() As Boolean
        Dim result As New clsResult()

        Try
            Dim ws As Excel._Worksheet = _Excel.App.ActiveWorkbook.Sheets("売上表")
            Dim FDs As Excel.FormatConditions = ws.Range("I4:I213").FormatConditions
            ' Exactly one condition is expected. If it is not a FormatCondition, the DirectCast
            ' throws and the catch records False.
            If FDs.Count = 1 Then
                Dim fd As Excel.FormatCondition = DirectCast(FDs(1), Excel.FormatCondition)
                result.AddResult(fd.Type = Excel.XlFormatConditionType.xlCellValue)
                result.AddResult(fd.Formula1 = "=15000")
                result.AddResult(fd.Operator = Excel.XlFormatConditionOperator.xlGreater)
                result.AddResult(Not fd.StopIfTrue)
                result.AddResult(CInt(fd.Font.Color) = &H659C)
                result.AddResult(CInt(fd.Interior.Color) = &H9CEBFF)
                ' One column and 210 rows means the rule covers exactly I4:I213.
                result.AddResult(fd.AppliesTo.Columns.Count = 1)
                result.AddResult(fd.AppliesTo.Rows.Count = 210)
            Else
                result.AddResult(False)
            End If

            FDs = ws.Range("C4:C213").FormatConditions
            If FDs.Count = 1 Then
                Dim fd As Excel.FormatCondition = DirectCast(FDs(1), Excel.FormatCondition)
                ' Two rule kinds are accepted for column C: a cell-value rule equal to 30, or a
                ' text rule whose Text is 30. Both need the same fill and no stop-if-true.
                Select Case fd.Type
                    Case Excel.XlFormatConditionType.xlCellValue
                        result.AddResult(fd.Formula1 = "=30")
                        result.AddResult(fd.Operator = Excel.XlFormatConditionOperator.xlEqual)
                        result.AddResult(Not fd.StopIfTrue)
                        result.AddResult(CInt(fd.Interior.Color) = &HCEC7FF)

                    Case Excel.XlFormatConditionType.xlTextString
                        result.AddResult(fd.Text = "30")  'fd.Textはダブルコーテーションなし
                        result.AddResult(Not fd.StopIfTrue)
                        result.AddResult(CInt(fd.Interior.Color) = &HCEC7FF)

                    Case Else
                        result.AddResult(False)
                End Select

                result.AddResult(fd.AppliesTo.Columns.Count = 1)
                result.AddResult(fd.AppliesTo.Rows.Count = 210)
            Else
                result.AddResult(False)
            End If

            ' Cells just outside each range (above, below, left and right) must carry no
            ' condition, so a rule applied to a larger range fails.
            result.AddResult(ws.Range("I3").FormatConditions.Count = 0)
            result.AddResult(ws.Range("I214").FormatConditions.Count = 0)
            result.AddResult(ws.Range("H4").FormatConditions.Count = 0)
            result.AddResult(ws.Range("J213").FormatConditions.Count = 0)
            result.AddResult(ws.Range("C3").FormatConditions.Count = 0)
            result.AddResult(ws.Range("C214").FormatConditions.Count = 0)
            result.AddResult(ws.Range("B4").FormatConditions.Count = 0)
            result.AddResult(ws.Range("D213").FormatConditions.Count = 0)

        Catch ex As Exception
            result.AddResult(False)
        End Try

        Return result.IsRight
    End Function

    Protected Overrides Function Mark2() As Boolean
        Dim result As New clsResult()

        Try
            Dim ws As Excel._Worksheet = _Excel.App.ActiveWorkbook.Worksheets("売上表")

            result.AddResult(CStr(ws.Range("E1").Text) = "※商品一覧表")
            ' Hyperlinks(1) throws when E1 has no link, and the catch records that as False. The
            ' link's SubAddress is passed to BeginWith together with 商品一覧!A1.
            result.AddResult(BeginWith(ws.Range("E1").Hyperlinks(1).SubAddress, "商品一覧!A1"))
            ' The neighbouring cells must have no links, so the link must be on E1 alone.
            result.AddResult(ws.Range("E2").Hyperlinks.Count = 0)
            result.AddResult(ws.Range("D1").Hyperlinks.Count = 0)
            result.AddResult(ws.Range("F1").Hyperlinks.Count = 0)

        Catch ex As Exception
            result.AddResult(False)
        End Try

        Return result.IsRight
    End Function
End Class
