' Grades the active workbook's built-in document properties: Author and Manager must each match
' the required text exactly, and any error raised while reading them adds a False result instead.
Imports Microsoft.Office.Interop
Public Class Q2_11
    Inherits clsExcelQuest

    '作成者とマネージャーの情報がコード指示通りになっている必要がある
    Protected Overrides Function Mark1() As Boolean
        Dim result As New clsResult()
        Try
            Dim bk As Excel.Workbook = _Excel.App.ActiveWorkbook
            result.AddResult(GetDocumentPropertyValue(bk.BuiltinDocumentProperties, "Author") = "田中花子")
            result.AddResult(GetDocumentPropertyValue(bk.BuiltinDocumentProperties, "Manager") = "営業部")
        Catch ex As Exception
            result.AddResult(False)
        End Try
        Return result.IsRight
    End Function
End Class
