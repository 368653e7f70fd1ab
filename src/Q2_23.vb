' Grades two steps on sheet 目標. Mark1 accepts any of four equivalent IF formulas in C4 that
' compare 年度別!C4 with the target in B4, and checks that the surrounding cells are unchanged. Mark2
' requires C5:C10 to follow C4, with a formula present or absent alike and the same fill colour.
' It then checks the C10 borders and the untouched cells.
Imports Microsoft.Office.Interop

Public Class Q2_23
    Inherits clsExcelQuest

    ''' <summary>
    ''' Records which accepted C4 formula matched, 1 to 4, or 0 for none; it is set by Mark1.
    ''' </summary>
    Dim mark1Pattern As Integer = 0

    '条件付き書式
    Protected Overrides Function Mark1() As Boolean
        Dim r As New clsResult
        Try
            Dim ws As Excel.Worksheet = _Excel.App.ActiveWorkbook.Sheets("目標")
            ' Reset on every call so that a match from an earlier run cannot carry over into this
            ' one.
            mark1Pattern = 0
            Dim str1 As String = ws.Range("C4").Formula
            ' The four forms differ only in operand order and in whether B4 carries the 目標!
            ' prefix; the comparison is on exact text, so any other wording fails.
            If (str1 = "=IF(年度別!C4>=目標!B4,""達成"",""未達成"")") Then
                mark1Pattern = 1
            ElseIf (str1 = "=IF(目標!B4<=年度別!C4,""達成"",""未達成"")") Then
                mark1Pattern = 2
            ElseIf (str1 = "=IF(B4<=年度別!C4,""達成"",""未達成"")") Then
                mark1Pattern = 3
            ElseIf (str1 = "=IF(年度別!C4>=B4,""達成"",""未達成"")") Then
                mark1Pattern = 4
            End If
            r.AddResult(mark1Pattern > 0)
            r.AddResult(ws.Range("C3").Formula = "目標達成状況")
            r.AddResult(ws.Range("B4").Formula = "60000")
            r.AddResult(ws.Range("D4").Formula = "")
        Catch ex As Exception
            r.AddResult(False) 'for safety
        End Try
        Return r.IsRight
    End Function

    '条件付き書式のコピー
    Protected Overrides Function Mark2() As Boolean
        Dim r As New clsResult
        Try
            Dim ws As Excel.Worksheet = _Excel.App.ActiveWorkbook.Sheets("目標")
            ' 該当で：条件が合えば
            Dim isContained As Boolean = ws.Range("C4").Formula().Length > 0
            For i As Integer = 5 To 10
                If (isContained) Then
                    r.AddResult(ws.Range("C" & i).Formula.Length > 0)
                Else
                    r.AddResult(ws.Range("C" & i).Formula.Length <= 0)
                End If
                r.AddResult(ws.Range("C" & i).Interior.Color = ws.Range("C4").Interior.Color)
            Next
            ' 罫線
            r.AddResult(ws.Range("C10").Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = Excel.XlLineStyle.xlDouble)
            r.AddResult(ws.Range("C10").Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous)
            r.AddResult(ws.Range("C10").Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Excel.XlLineStyle.xlContinuous)
            r.AddResult(ws.Range("C10").Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous)
            r.AddResult(ws.Range("C10").Borders(Excel.XlBordersIndex.xlInsideHorizontal).LineStyle = Excel.XlLineStyle.xlLineStyleNone)
            r.AddResult(ws.Range("C10").Borders(Excel.XlBordersIndex.xlInsideVertical).LineStyle = Excel.XlLineStyle.xlLineStyleNone)
            r.AddResult(ws.Range("C10").Borders(Excel.XlBordersIndex.xlEdgeTop).Weight = Excel.XlBorderWeight.xlThick)
            r.AddResult(ws.Range("C10").Borders(Excel.XlBordersIndex.xlEdgeBottom).Weight = Excel.XlBorderWeight.xlMedium)
            r.AddResult(ws.Range("C10").Borders(Excel.XlBordersIndex.xlEdgeLeft).Weight = Excel.XlBorderWeight.xlThin)
            r.AddResult(ws.Range("C10").Borders(Excel.XlBordersIndex.xlEdgeRight).Weight = Excel.XlBorderWeight.xlMedium)
            r.AddResult(ws.Range("C10").Borders(Excel.XlBordersIndex.xlInsideHorizontal).Weight = Excel.XlBorderWeight.xlThin)
            r.AddResult(ws.Range("C10").Borders(Excel.XlBordersIndex.xlInsideVertical).Weight = Excel.XlBorderWeight.xlThin)
            ' 該当：条件が合えば
            r.AddResult(ws.Range("C3").Formula = "目標達成状況")
            r.AddResult(ws.Range("C11").Formula = "")
            '条件にあてはまらなければ
            r.AddResult(ws.Range("B4").Formula = "60000")
            r.AddResult(ws.Range("D10").Formula = "")
        Catch ex As Exception
            r.AddResult(False) 'for safety
        End Try
        Return r.IsRight
    End Function

End Class
