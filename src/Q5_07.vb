' Grades two steps on the first sheet: an icon-set conditional format over H4:H43, and a pass/fail
' formula filled down I4:I43. Checks run cell by cell and stop once IsRight reports failure.
' Boundary cells outside the expected range are then tested, so a format or formula that spills
' past it fails. Exceptions in either method, including a condition that cannot be cast to an icon
' set, are caught and recorded as False.
Imports Microsoft.VisualBasic
Imports System
Imports Microsoft.Office.Interop
Imports MOS2010.clsOfficeQuest

Public Class Q5_07 : Inherits clsExcelQuest
    '①
    Protected Overrides Function Mark1() As Boolean
        Dim oRes As New clsResult()

        Try
            Dim objWs As Excel.Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)

            ' H4からH43まで、条件付き書式を設定
            For i As Integer = 4 To 43
                ' Each cell in the range must carry exactly one condition. A cell with none, or
                ' with several, records False without being read.
                If objWs.Range("H" & i).FormatConditions.Count = 1 Then
                    Dim fcon As Excel.IconSetCondition = objWs.Range("H" & i).FormatConditions(1)
                    ' 種類がアイコンセット
                    oRes.AddResult(fcon.Type = Excel.XlFormatConditionType.xlIconSets)
                    ' 反転する(%ReverseOrder)がオフ 
                    oRes.AddResult(fcon.ReverseOrder = False)
                    ' アイコンのみ表示がオフ 
                    oRes.AddResult(fcon.ShowIconOnly = False)
                    '数値が25％以上50％未満は"3"（黄）、50％～75％未満は"4"（黄、黒白）
                    'アイコンセットのルールに従う
                    oRes.AddResult(fcon.IconCriteria(2).Type = Excel.XlConditionValueTypes.xlConditionValuePercent)
                    ' Criteria 2 to 4 are the thresholds between the icons of the four-icon set.
                    ' Each must be a percent type with the value 25, 50 or 75 respectively.
                    ' Criterion 1 is not checked.
                    oRes.AddResult(fcon.IconCriteria(2).Value = 25)
                    oRes.AddResult(fcon.IconCriteria(3).Type = Excel.XlConditionValueTypes.xlConditionValuePercent)
                    oRes.AddResult(fcon.IconCriteria(3).Value = 50)
                    oRes.AddResult(fcon.IconCriteria(4).Type = Excel.XlConditionValueTypes.xlConditionValuePercent)
                    oRes.AddResult(fcon.IconCriteria(4).Value = 75)

                    ' The set must be exactly xl4CRV; any other four-icon set fails even with the
                    ' same thresholds.
                    oRes.AddResult(fcon.IconSet.ID = Excel.XlIconSet.xl4CRV)

                    '適用先の参照が「=$H$4:$H$43」
                    oRes.AddResult(fcon.AppliesTo.Columns.Count = 1) 'H列のみ
                    ' A single rule covering H4:H43 gives AppliesTo one column and 43 - 4 + 1 = 40
                    ' rows. Separate per-cell rules would report one row and fail here.
                    oRes.AddResult(fcon.AppliesTo.Rows.Count = 40) 'H4:H43のみ
                Else
                    oRes.AddResult(False)
                End If
                ' Stopping at the first bad row skips reading the remaining rows once the result
                ' has already failed.
                If Not oRes.IsRight Then
                    Exit For
                End If
            Next

            ' H列の範囲外のセルに条件付き書式は設定されていない
            oRes.AddResult(objWs.Range("H3").FormatConditions.Count = 0)
            oRes.AddResult(objWs.Range("H44").FormatConditions.Count = 0)
            ', G列、I列に条件付き書式が設定されてない
            oRes.AddResult(objWs.Range("G4:G43").FormatConditions.Count = 0)
            oRes.AddResult(objWs.Range("I4:I43").FormatConditions.Count = 0)

        Catch ex As Exception
            oRes.AddResult(False)
        End Try

        Return oRes.IsRight
    End Function

    '②
    Protected Overrides Function Mark2() As Boolean
        Dim oRes As New clsResult()

        Try
            Dim objWs As Excel.Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)

            ' E列かF列のどちらかが40点未満の場合は「F」を表示
            Dim formula As String = objWs.Range("I4").Formula
            Dim nPattern As Integer = 0
            ' Doubled quotes inside VB strings stand for one quotation mark, so this line matches
            ' =IF(OR(E4<40,F4<40),"F","").
            If formula = "=IF(OR(E4<40,F4<40),""F"","""")" Then
                nPattern = 1
            ElseIf formula = "=IF(OR(F4<40,E4<40),""F"","""")" Then
                nPattern = 2
            ElseIf formula = "=IF(OR($E4<40,$F4<40),""F"","""")" Then
                nPattern = 3
            ElseIf formula = "=IF(OR($F4<40,$E4<40),""F"","""")" Then
                nPattern = 4
            ElseIf formula = "=IF(OR(40>E4,40>F4),""F"","""")" Then
                nPattern = 5
            ElseIf formula = "=IF(OR(40>F4,40>E4),""F"","""")" Then
                nPattern = 6
            ElseIf formula = "=IF(OR(40>$E4,40>$F4),""F"","""")" Then
                nPattern = 7
            ElseIf formula = "=IF(OR(40>$F4,40>$E4),""F"","""")" Then
                nPattern = 8
            Else
                'パターン外
                oRes.AddResult(False)
            End If

            ' When nPattern stays 0, the fill-down check is skipped, and the False added above
            ' already fails the step.
            If nPattern > 0 Then
                For i As Integer = 5 To 43
                    formula = objWs.Range("I" & i).Formula

                    ' Rows 5 to 43 must use the same spelling as I4 with their own row number. For
                    ' example, pattern 3 at i = 7 expects =IF(OR($E7<40,$F7<40),"F",""). Unlike
                    ' I4, these formulas are trimmed before comparing.
                    Select Case nPattern
                        Case 1
                            oRes.AddResult(formula.Trim = "=IF(OR(E" & i & "<40,F" & i & "<40),""F"","""")")
                        Case 2
                            oRes.AddResult(formula.Trim = "=IF(OR(F" & i & "<40,E" & i & "<40),""F"","""")")
                        Case 3
                            oRes.AddResult(formula.Trim = "=IF(OR($E" & i & "<40,$F" & i & "<40),""F"","""")")
                        Case 4
                            oRes.AddResult(formula.Trim = "=IF(OR($F" & i & "<40,$E" & i & "<40),""F"","""")")
                        Case 5
                            oRes.AddResult(formula.Trim = "=IF(OR(40>E" & i & ",40>F" & i & "),""F"","""")")
                        Case 6
                            oRes.AddResult(formula.Trim = "=IF(OR(40>F" & i & ",40>E" & i & "),""F"","""")")
                        Case 7
                            oRes.AddResult(formula.Trim = "=IF(OR(40>$E" & i & ",40>$F" & i & "),""F"","""")")
                        Case 8
                            oRes.AddResult(formula.Trim = "=IF(OR(40>$F" & i & ",40>$E" & i & "),""F"","""")")
                    End Select
                    If Not oRes.IsRight Then
                        Exit For
                    End If
                Next i

            End If

            ' The header in I3 and the empty cells I44 and J43 show the formula was not pasted
            ' over the header or filled past row 43 or into column J. H4 must still hold its SUM.
            oRes.AddResult(objWs.Range("I3").Formula = "理系評価")
            oRes.AddResult(objWs.Range("I44").Formula = "")
            oRes.AddResult(objWs.Range("H4").Formula = "=SUM(C4:G4)")

            oRes.AddResult(objWs.Range("J43").Formula = "")

        Catch ex As Exception
            oRes.AddResult(False)
        End Try

        Return oRes.IsRight
    End Function


End Class
