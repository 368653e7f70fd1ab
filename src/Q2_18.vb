' Grades cell A14 on the first worksheet: its hyperlink must be gone while its displayed text
' stays exactly as given, and any error adds a False result.
Imports Microsoft.Office.Interop
Public Class Q2_18
    Inherits clsExcelQuest

    Protected Overrides Function Mark1() As Boolean
        Dim result As New clsResult()
        Try
            Dim sheet As Excel._Worksheet
            sheet = _Excel.App.ActiveWorkbook.Worksheets(1)
            result.AddResult(sheet.Range("A14").Hyperlinks.Count = 0)
            result.AddResult(sheet.Range("A14").Text = "※対21年前年度比：105.9%")
        Catch ex As Exception
            result.AddResult(False)
        End Try
        Return result.IsRight
    End Function
End Class
