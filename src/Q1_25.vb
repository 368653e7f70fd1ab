' Checks the キャンペーン sheet of the active workbook in two passes. Mark1 walks A4:A9, requiring each
' cell's displayed text to match the region names in order and its number format to equal a fixed
' string, then checks the A3 header. Mark2 requires B4:B9 to display 2011/4/10 in bold, B3 to read
' 日程, and B10 and C5 to be empty.
Imports System.Windows.Forms
Imports System.Drawing
Imports Excel = Microsoft.Office.Interop.Excel

Public Class Q1_25
    Inherits clsExcelQuest

    Protected Overrides Function Mark1() As Boolean
        Dim ret As New clsResult
        Dim ws As Excel.Worksheet
        Dim arr As String()
        Dim cnt As Integer

        Try
            ws = _Excel.App.ActiveWorkbook.Sheets("キャンペーン")
            arr = {"福岡", "広島", "大阪", "名古屋", "東京", "北海道"}
            'A列の"福岡"以降が印刷の範囲
            cnt = arr.Length() - 1
            ' Index r maps to worksheet row r + 4, so arr(0) 福岡 is expected in A4 and arr(5) 北海道
            ' in A9, with cnt = 5.
            For r As Integer = 0 To cnt
                '名前自体を示す文字列
                ret.AddResult((ws.Cells(r + 4, 1).Text() = arr(r)))
                'number formatは　#,##0;[赤]-#,##0
                ret.AddResult((ws.Cells(r + 4, 1).NumberFormat() = "#,##0;[赤]-#,##0"))

            Next
            'A3のテキストは"地区”
            ret.AddResult(ws.Range("A3").Text = "地区")

        Catch ex As Exception
            ret.AddResult(False)
        End Try
        Return ret.IsRight
    End Function

    Protected Overrides Function Mark2() As Boolean
        Dim ret As New clsResult
        Try
            Dim book As Excel.Workbook
            Dim ws As Excel.Worksheet
            book = _Excel.App.ActiveWorkbook
            ws = book.Sheets("キャンペーン")

            For r As Integer = 4 To 9
                'Excel 2007 の場合、xx/*/*/*/*  の形のテキストを入れると変換されるので
                'それを期待
                ret.AddResult(ws.Cells(r, 2).Text = "2011/4/10")
                ret.AddResult(ws.Cells(r, 2).font.bold)
            Next
            ret.AddResult(ws.Range("B3").Text = "日程")
            ret.AddResult(ws.Range("B10").Text = "")
            ret.AddResult(ws.Range("C5").Text = "")
            ret.AddResult(ws.Range("B10").Text = "")
        Catch ex As Exception
            ret.AddResult(False)
        End Try
        Return ret.IsRight
    End Function
End Class
