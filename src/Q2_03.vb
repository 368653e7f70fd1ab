' Grades an answer workbook through Excel interop: each Mark method opens a named sheet of the
' active workbook, records a series of pass/fail checks in a fresh clsResult and returns its
' IsRight. Mark1 checks that the average formula sits at E12 of 平均 and in none of the cells around
' it. Mark2 checks the page layout of 日本. Any COM or cast error is caught and recorded as one more
' False check.
Imports Microsoft.Office.Interop.Excel

Public Class Q2_03
    Inherits clsExcelQuest

    Protected Overrides Function Mark1() As Boolean
        Dim myResult As New clsResult

        Try
            Dim sheetValue As _Worksheet = _Excel.App.ActiveWorkbook.Sheets("平均")

            Dim formulaText As String = sheetValue.Range("E12").Formula
            ' The 3D reference form is matched as exact text. Any other answer must list the three
            ' sheet cells one by one.
            If formulaText = "=AVERAGE(日本:中国!E12)" Then
                myResult.AddResult(True)
            Else
                Dim myList As New List(Of String)
                myList.AddRange({"日本!E12", "アメリカ!E12", "中国!E12"})
                ' For example, with "=AVERAGE(日本!E12, 中国!E12,アメリカ!E12)" start is 9, and the text
                ' up to the first ")" is split on commas and trimmed. Each part is then struck
                ' from myList. A duplicate or unknown part records False and stops the loop, and a
                ' missing part leaves myList.Count above 0.
                If formulaText.IndexOf("=AVERAGE(") = 0 And formulaText.IndexOf(")") >= 0 Then
                    Dim start = "=AVERAGE(".Length
                    Dim length = formulaText.IndexOf(")") - start
                    Dim formulas() As String = formulaText.Substring(start, length).Split(","c)
                    For Each value In formulas
                        Dim formula = value.Trim
                        If myList.Contains(formula) Then
                            myList.Remove(formula)
                        Else
                            myResult.AddResult(False)
                            Exit For
                        End If
                    Next
                    myResult.AddResult(myList.Count = 0)
                Else
                    myResult.AddResult(False)
                End If
            End If
            ' The four cells around E12 must hold no formula, so an answer entered over a wider
            ' area fails.
            myResult.AddResult(CStr(sheetValue.Range("E11").Formula) = "")
            myResult.AddResult(CStr(sheetValue.Range("E13").Formula) = "")
            myResult.AddResult(CStr(sheetValue.Range("D12").Formula) = "")
            myResult.AddResult(CStr(sheetValue.Range("F12").Formula) = "")

        Catch ex As Exception
            myResult.AddResult(False)
        End Try
        Return myResult.IsRight
    End Function
    Protected Overrides Function Mark2() As Boolean
        Dim myResult As New clsResult

        Try
            Dim sheetValue As _Worksheet = _Excel.App.ActiveWorkbook.Sheets("日本")
            ' Both page-break counts must be 0.
            myResult.AddResult(sheetValue.VPageBreaks.Count = 0)
            myResult.AddResult(sheetValue.HPageBreaks.Count = 0)
            myResult.AddResult(CompWindowView(_Excel.App.ActiveWindow, sheetValue, XlWindowView.xlPageBreakPreview))   'ページ表示
            myResult.AddResult(sheetValue.PageSetup.Orientation = XlPageOrientation.xlPortrait)        '印刷の向き:縦
            myResult.AddResult(CInt(sheetValue.PageSetup.Zoom) = 74) '拡大/縮小
            myResult.AddResult(sheetValue.PageSetup.PaperSize = XlPaperSize.xlPaperA4) '用紙サイズ:A4

        Catch ex As Exception
            myResult.AddResult(False)
        End Try
        Return myResult.IsRight
    End Function

End Class
