' Checks a nested IF formula in D4 of the first sheet, accepting either comparison order. It also
' checks the displayed text of nearby cells and the formula copied to D5.
Imports Microsoft.Office.Interop.Excel

Public Class Q2_06
    Inherits clsExcelQuest

    Protected Overrides Function Mark1() As Boolean
        Dim myResult As New clsResult

        Try
            Dim sheetValue As _Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)
            myResult.AddResult(CStr(sheetValue.Range("D4").Formula) = "=IF(E4>=25,""在庫あり"",IF(E4>=10,""在庫希少"",""要発注""))" Or CStr(sheetValue.Range("D4").Formula) = "=IF(25<=E4,""在庫あり"",IF(10<=E4,""在庫希少"",""要発注""))")
            myResult.AddResult(CStr(sheetValue.Range("C4").Text) = "1,500")
            myResult.AddResult(CStr(sheetValue.Range("E4").Text) = "25")
            myResult.AddResult(CStr(sheetValue.Range("D3").Text) = "在庫")

            ' Unlike D4, D5 is matched only in the E5>=25 form.
            myResult.AddResult(CStr(sheetValue.Range("D5").Formula) = "=IF(E5>=25,""在庫あり"",IF(E5>=10,""在庫希少"",""要発注""))")

        Catch ex As Exception
            myResult.AddResult(False)
        End Try
        Return myResult.IsRight
    End Function


End Class
