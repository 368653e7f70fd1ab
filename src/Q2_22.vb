' Mark1 checks that the active workbook has a style named 表見出し with a 12-point font, and Mark2
' checks that A1:C3 on the first sheet is no longer merged.
Imports Microsoft.Office.Interop

Public Class Q2_22
    Inherits clsExcelQuest


    Protected Overrides Function Mark1() As Boolean
        '新しいスタイルの作成
        Dim r As New clsResult
        Try
            Dim book As Excel.Workbook = _Excel.App.ActiveWorkbook
            Dim style As Excel.Style
            ' A missing style makes Styles() throw, which lands in the Catch; the IsNothing branch
            ' covers a Nothing return.
            style = book.Styles("表見出し")
            If Not IsNothing(style) Then
                r.AddResult(CDbl(style.Font.Size) = 12)
            Else
                r.AddResult(False)  'for safety
            End If
        Catch ex As Exception
            r.AddResult(False) 'for safety
        End Try
        Return r.IsRight
    End Function

    Protected Overrides Function Mark2() As Boolean
        '書式のクリア
        Dim r As New clsResult
        Try
            Dim ws As Excel.Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)
            r.AddResult(ws.Range("A1:C3").MergeCells = False)
        Catch ex As Exception
            r.AddResult(False) 'for safety
        End Try
        Return r.IsRight
    End Function

End Class
