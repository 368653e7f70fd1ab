''' <summary>
''' 5_11 複数のブックを操作する
''' </summary>
Public Class Q5_11
    Inherits clsExcelQuest

    ''' <summary>
    ''' Closes the Office instance before the base class clean-up runs.
    ''' </summary>
    Public Overrides Sub AfterClose()
        _Excel.CloseOffice()
        MyBase.AfterClose()

    End Sub

    Protected Overrides Function Mark1() As Boolean
        Dim objResult As New clsResult

        Try
            Dim wind1 As Microsoft.Office.Interop.Excel.Window = Nothing
            Dim wind2 As Microsoft.Office.Interop.Excel.Window = Nothing

            ' Looks for the window captioned with the exam file name and the one captioned
            ' 年間.xlsx. If a caption occurs more than once, the last matching window is kept.
            For Each w As Microsoft.Office.Interop.Excel.Window In _Excel.App.Windows
                If w.Caption = _ExamQuest.FileName Then
                    wind1 = w
                End If
                If w.Caption = "年間.xlsx" Then
                    wind2 = w
                End If
            Next
            ' Exactly two windows must be open, so any extra window fails the part.
            If Not IsNothing(wind1) And Not IsNothing(wind2) And _Excel.App.Windows.Count = 2 Then
                ' The windows must be stacked vertically: whichever has the smaller Top is the
                ' upper one, and both must share Left and Width. The lower one must start between
                ' the upper one's bottom edge and 2 units below it; an upper window at Top 0 with
                ' Height 300 needs a lower Top from 300 to 302. Equal tops fail.
                If wind1.Top < wind2.Top Then
                    objResult.AddResult(wind1.Left = wind2.Left)
                    objResult.AddResult(wind1.Width = wind2.Width)
                    objResult.AddResult(wind2.Top >= wind1.Top + wind1.Height)
                    objResult.AddResult(wind2.Top <= wind1.Top + wind1.Height + 2)
                ElseIf wind2.Top < wind1.Top Then
                    objResult.AddResult(wind1.Left = wind2.Left)
                    objResult.AddResult(wind1.Width = wind2.Width)
                    objResult.AddResult(wind1.Top >= wind2.Top + wind2.Height)
                    objResult.AddResult(wind1.Top <= wind2.Top + wind2.Height + 2)
                Else
                    objResult.AddResult(False)
                End If
            Else
                objResult.AddResult(False)
            End If
        Catch ex As Exception
            objResult.AddResult(False)
        End Try

        Return objResult.IsRight

    End Function

    Protected Overrides Function Mark2() As Boolean
        Dim objResult As New clsResult
        Try
            Dim wb As Microsoft.Office.Interop.Excel.Workbook
            ' Workbooks(name) throws when no open workbook has that name, and the Catch records
            ' this as a failure.
            wb = _Excel.App.Workbooks(_ExamQuest.FileName)
            ' The exam workbook must keep one sheet, named 1～3月号, whose F3 shows 1月号. 年間.xlsx must
            ' have two sheets: 集計 first, then a sheet with that same name and F3 text.
            If wb.Sheets.Count = 1 Then
                objResult.AddResult(CType(wb.Sheets.Item(1), Microsoft.Office.Interop.Excel.Worksheet).Name = "1～3月号")
                objResult.AddResult(CType(wb.Sheets.Item(1), Microsoft.Office.Interop.Excel.Worksheet).Range("F3").Text = "1月号")
            Else
                objResult.AddResult(False)
            End If
            wb = _Excel.App.Workbooks("年間.xlsx")
            If wb.Sheets.Count = 2 Then
                objResult.AddResult(CType(wb.Sheets.Item(1), Microsoft.Office.Interop.Excel.Worksheet).Name = "集計")
                objResult.AddResult(CType(wb.Sheets.Item(1), Microsoft.Office.Interop.Excel.Worksheet).Range("F3").Text = "7～9月号")
                objResult.AddResult(CType(wb.Sheets.Item(2), Microsoft.Office.Interop.Excel.Worksheet).Name = "1～3月号")
                objResult.AddResult(CType(wb.Sheets.Item(2), Microsoft.Office.Interop.Excel.Worksheet).Range("F3").Text = "1月号")
            Else
                objResult.AddResult(False)
            End If

        Catch ex As Exception
            objResult.AddResult(False)
        End Try
        Return objResult.IsRight

    End Function

End Class
