' Checks the sheet set of the active workbook. Mark1 requires exactly the three named sheets, and
' Mark2 requires 平均 to be visible.
Imports Microsoft.Office.Interop.Excel

Public Class Q2_10
    Inherits clsExcelQuest

    Protected Overrides Function Mark1() As Boolean
        Dim myResult As New clsResult

        Try
            Dim mySheets As New List(Of String)
            mySheets.AddRange({"日本", "アメリカ", "平均"})

            Dim sheetValues As Sheets = _Excel.App.Sheets
            For Each sheetValue As _Worksheet In sheetValues
                Dim sheetName = sheetValue.Name
                ' Each name is struck from the list when its sheet is found. Any other sheet
                ' records False and ends the loop, and a sheet that is never found keeps Count
                ' above 0. For example, sheets 日本 and 平均 leave アメリカ in the list, so Count is 1.
                If mySheets.Contains(sheetName) Then
                    mySheets.Remove(sheetName)
                Else
                    myResult.AddResult(False)
                    Exit For
                End If
            Next
            myResult.AddResult(mySheets.Count = 0)
        Catch ex As Exception
            myResult.AddResult(False)
        End Try
        Return myResult.IsRight
    End Function
    Protected Overrides Function Mark2() As Boolean
        Dim myResult As New clsResult

        Try
            Dim sheetValue As _Worksheet = _Excel.App.ActiveWorkbook.Sheets("平均")
            myResult.AddResult(CBool(sheetValue.Visible))
        Catch ex As Exception
            myResult.AddResult(False)
        End Try
        Return myResult.IsRight
    End Function

End Class
