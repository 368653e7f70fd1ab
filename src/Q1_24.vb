' Mark1 checks that the active workbook has a custom view named 縮小表示. When shown, that view must
' activate the 年間 sheet at 75% zoom in page layout view.
Imports System.Windows.Forms
Imports Excel = Microsoft.Office.Interop.Excel

Public Class Q1_24
    Inherits clsExcelQuest

    Protected Overrides Function Mark1() As Boolean
        Dim ret As New clsResult
        Try
            Dim book As Excel.Workbook
            book = _Excel.App.ActiveWorkbook

            ' Showing a custom view changes the window state, so the current state is first saved
            ' under a temporary view. The Finally block restores and deletes that view even when
            ' showing 縮小表示 fails.
            book.CustomViews.Add("____VELROVIK_CHECK____")
            Try
                book.CustomViews.Item("縮小表示").Show()
                ret.AddResult((CType(book.ActiveSheet, Excel.Worksheet)).Name = "年間")
                ret.AddResult(CDbl(_Excel.App.ActiveWindow.Zoom) = 75)
                ret.AddResult(_Excel.App.ActiveWindow.View = Excel.XlWindowView.xlPageLayoutView)
            Catch ex As Exception
                ret.AddResult(False)
            Finally
                book.CustomViews.Item("____VELROVIK_CHECK____").Show()
                book.CustomViews.Item("____VELROVIK_CHECK____").Delete()
            End Try
        Catch ex As Exception
            ret.AddResult(False)
        End Try
        Return ret.IsRight
    End Function
End Class
