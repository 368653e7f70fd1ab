' Grades a sales table on the first sheet of the active workbook. Mark1 compares displayed cell
' text with expected strings. Mark2 checks that F4:F34 carries exactly one five-arrow icon-set
' rule with percent thresholds, and that the cells around that range carry no rules. Each check is
' recorded in a clsResult, and any exception records False.
Imports Microsoft.Office.Interop.Excel

Public Class Q2_04
    Inherits clsExcelQuest

    Protected Overrides Function Mark1() As Boolean
        Dim myResult As New clsResult

        Try
            Dim sheetValue As _Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)
            ' The values are kept as formatted text because they are compared with Range.Text,
            ' which includes thousands separators and percent signs.
            Dim datalist = {"販売店コード", "大森電機", "荒木　泰明", "13,720", "7,120", "95%",
                            "20110", "上田販売", "大久保　純也", "17,380", "7,900", "104%",
                            "30020", "千田電機販売", "久木田　博", "16,840", "16,630", "102%",
                            "10040", "高橋電化", "野田　恭一郎", "13,270", "19,900", "108%",
                            "30050", "東野システム", "畑　慎之介", "8,740", "7,200", "109%",
                            "20090", "わたなべ通信システム"}

            For row = 0 To datalist.Length - 1
                ' Item i is compared with the cell at row i + 3, column i Mod 6 + 1. For example,
                ' i = 7 reads row 10, column 2.
                myResult.AddResult(CStr(DirectCast(sheetValue.Cells(row + 3, row Mod 6 + 1), Range).Text) = datalist(row))
            Next

        Catch ex As Exception
            myResult.AddResult(False)
        End Try
        Return myResult.IsRight
    End Function
    Protected Overrides Function Mark2() As Boolean
        Dim myResult As New clsResult

        Try
            Dim sheetValue As _Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)
            Dim formatsValue As FormatConditions

            formatsValue = sheetValue.Range("F4:F34").FormatConditions
            ' A count other than 1 records False without inspecting any rule.
            If formatsValue.Count = 1 Then
                ' If the single rule is not an icon set, this cast or the property reads below
                ' throw, and the Catch records False.
                Dim formatValue As IconSetCondition = formatsValue.Item(1)
                myResult.AddResult(formatValue.Type = XlFormatConditionType.xlIconSets)
                myResult.AddResult(formatValue.ReverseOrder = False)
                myResult.AddResult(formatValue.ShowIconOnly = False)
                ' The five thresholds must be percent types at 0, 20, 40, 60 and 80, in that
                ' order.
                myResult.AddResult(formatValue.IconCriteria(1).Type = XlConditionValueTypes.xlConditionValuePercent)
                myResult.AddResult(CDbl(formatValue.IconCriteria(1).Value) = 0)
                myResult.AddResult(formatValue.IconCriteria(2).Type = XlConditionValueTypes.xlConditionValuePercent)
                myResult.AddResult(CDbl(formatValue.IconCriteria(2).Value) = 20)
                myResult.AddResult(formatValue.IconCriteria(3).Type = XlConditionValueTypes.xlConditionValuePercent)
                myResult.AddResult(CDbl(formatValue.IconCriteria(3).Value) = 40)
                myResult.AddResult(formatValue.IconCriteria(4).Type = XlConditionValueTypes.xlConditionValuePercent)
                myResult.AddResult(CDbl(formatValue.IconCriteria(4).Value) = 60)
                myResult.AddResult(formatValue.IconCriteria(5).Type = XlConditionValueTypes.xlConditionValuePercent)
                myResult.AddResult(CDbl(formatValue.IconCriteria(5).Value) = 80)
                myResult.AddResult(DirectCast(formatValue.IconSet, IconSet).ID = XlIconSet.xl5Arrows)

                ' One column by 31 rows is the size of F4:F34, so the rule must span exactly that
                ' shape.
                myResult.AddResult(formatValue.AppliesTo.Columns.Count = 1)
                myResult.AddResult(formatValue.AppliesTo.Rows.Count = 31)
            Else
                myResult.AddResult(False)
            End If

            ' The header above, the row below and the adjacent columns must have no rules, so a
            ' rule spread past F4:F34 fails here.
            myResult.AddResult(sheetValue.Range("F3").FormatConditions.Count = 0)
            myResult.AddResult(sheetValue.Range("F35").FormatConditions.Count = 0)
            myResult.AddResult(sheetValue.Range("E4:E34").FormatConditions.Count = 0)
            myResult.AddResult(sheetValue.Range("G4:G34").FormatConditions.Count = 0)

        Catch ex As Exception
            myResult.AddResult(False)
        End Try
        Return myResult.IsRight
    End Function

End Class
