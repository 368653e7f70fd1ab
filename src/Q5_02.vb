' Marks a filtering and cell-style task on the active workbook. Mark1 requires an active
' AutoFilter whose range starts at A3 and spans six columns. It also requires a dynamic filter
' with the same criterion on columns three to five, and no filter on columns two and six. Mark2
' requires a named cell style to have one exact font colour.
Imports Excel = Microsoft.Office.Interop.Excel

Public Class Q5_02
    Inherits clsExcelQuest

    Protected Overrides Function Mark1() As Boolean
        Dim Result As New clsResult
        Try
            Dim w As Excel._Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)
            Result.AddResult(w.AutoFilter.FilterMode)
            Result.AddResult(w.AutoFilter.Range.Column = 1)
            Result.AddResult(w.AutoFilter.Range.Row = 3)
            Result.AddResult(CBool(w.AutoFilter.Range.Columns.Count = 6))
            ' Filters.Item is indexed relative to the filter range; because the range starts in
            ' column 1, item 3 is column C.
            Result.AddResult(w.AutoFilter.Filters.Item(3).Count = 1)
            Result.AddResult(CInt(w.AutoFilter.Filters.Item(3).Criteria1) = 33)
            Result.AddResult(w.AutoFilter.Filters.Item(3).On)
            Result.AddResult(w.AutoFilter.Filters.Item(3).Operator = Microsoft.Office.Interop.Excel.XlAutoFilterOperator.xlFilterDynamic)
            Result.AddResult(w.AutoFilter.Filters.Item(4).Count = 1)
            Result.AddResult(CInt(w.AutoFilter.Filters.Item(4).Criteria1) = 33)
            Result.AddResult(w.AutoFilter.Filters.Item(4).On)
            Result.AddResult(w.AutoFilter.Filters.Item(4).Operator = Microsoft.Office.Interop.Excel.XlAutoFilterOperator.xlFilterDynamic)
            Result.AddResult(w.AutoFilter.Filters.Item(5).Count = 1)
            Result.AddResult(CInt(w.AutoFilter.Filters.Item(5).Criteria1) = 33)
            Result.AddResult(w.AutoFilter.Filters.Item(5).On)
            Result.AddResult(w.AutoFilter.Filters.Item(5).Operator = Microsoft.Office.Interop.Excel.XlAutoFilterOperator.xlFilterDynamic)
            ' Column one is not checked at all; only columns two and six must be off.
            Result.AddResult(Not w.AutoFilter.Filters.Item(2).On)
            Result.AddResult(Not w.AutoFilter.Filters.Item(6).On)
        Catch ex As Exception
            Result.AddResult(False)
        End Try
        Return Result.IsRight
    End Function

    Protected Overrides Function Mark2() As Boolean
        Dim Result As New clsResult
        Try
            Dim Doc As Excel.Workbook = _Excel.App.ActiveWorkbook
            ' The style is looked up by its localised name, and either a Nothing result or an
            ' exception from the lookup fails the check.
            Dim s As Excel.Style = Doc.Styles.Item("見出し 1")
            If Not IsNothing(s) Then
                ' The colour is compared as a whole number, so only an exact match passes.
                Result.AddResult(CInt(s.Font.Color) = 15773696)
            Else
                Result.AddResult(False)
            End If
        Catch ex As Exception
            Result.AddResult(False)
        End Try
        Return Result.IsRight
    End Function
End Class
