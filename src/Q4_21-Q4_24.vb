' Graders for four Excel exercises, each class overriding Mark1 and Mark2 of clsExcelQuest to
' inspect the active workbook through Excel interop. Every method starts a fresh clsResult, adds
' one boolean per check with AddResult, and returns the IsRight verdict. Any exception, such as a
' missing sheet, an absent shape or an empty FormatConditions collection, is caught and recorded
' as one failing check rather than propagated. The classes share no state beyond what
' clsExcelQuest supplies, and the methods can be called in any order.
Imports Excel = Microsoft.Office.Interop.Excel
Imports Office = Microsoft.Office.Core

''' <summary>
''' Grades a conditional-average exercise on the sheet "19歳以上" and an IF/AND award formula on the
''' sheet "表彰".
''' </summary>
Public Class Q4_21
    Inherits clsExcelQuest

    ''' <summary>
    ''' Accepts D4 in any of eight listed AVERAGEIF or AVERAGEIFS spellings, records which arguments
    ''' carry $ before the row, then requires E4:H4 to repeat that same pattern, and finally checks
    ''' that neighbouring cells hold no average formula.
    ''' </summary>
    Protected Overrides Function Mark1() As Boolean
        Dim _Result As New clsResult
        Dim xlRange As Excel.Range
        Dim xlSheet As Excel._Worksheet
        ' The three flags are numbered by argument position in whichever function D4 uses, so
        ' their meaning differs between the AVERAGEIF branch and the AVERAGEIFS branch.
        Dim firstArgRowsAbsolute As Boolean
        Dim secondArgRowsAbsolute As Boolean
        Dim thirdArgRowsAbsolute As Boolean
        Dim c As Integer

        Try
            ' Indexing Sheets by name throws if the sheet was renamed, and the catch turns that
            ' into a failed result.
            xlSheet = _Excel.App.ActiveWorkbook.Sheets("19歳以上")
            firstArgRowsAbsolute = False
            secondArgRowsAbsolute = False
            thirdArgRowsAbsolute = False

            xlRange = xlSheet.Range("D4")
            ' "=AVERAGEIFS(" does not start with "=AVERAGEIF(" because of the S before the
            ' parenthesis, so AVERAGEIFS formulas fall to the Else branch.
            If xlRange.Formula.StartsWith("=AVERAGEIF(") Then
                '絶対参照判定
                If xlRange.Formula = "=AVERAGEIF($C$7:$C$36,$C$4,D7:D36)" Then
                    '列行ともに絶対
                    firstArgRowsAbsolute = True
                    secondArgRowsAbsolute = True
                    _Result.AddResult(True)
                ElseIf xlRange.Formula = "=AVERAGEIF($C$7:$C$36,$C$4,D$7:D$36)" Then
                    '範囲は列行ともに絶対、終端セルは行のみ絶対
                    firstArgRowsAbsolute = True
                    secondArgRowsAbsolute = True
                    thirdArgRowsAbsolute = True
                    _Result.AddResult(True)
                ElseIf xlRange.Formula = "=AVERAGEIF($C7:$C36,$C4,D$7:D$36)" Then
                    '範囲は相対、終端セルは行のみ絶対
                    thirdArgRowsAbsolute = True
                    _Result.AddResult(True)
                ElseIf xlRange.Formula = "=AVERAGEIF($C7:$C36,$C4,D7:D36)" Then
                    '範囲は相対、終端セルは相対
                    _Result.AddResult(True)
                Else
                    _Result.AddResult(False)
                End If

                ' The copy check runs only when D4 matched an accepted form; otherwise the flags
                ' would describe no valid pattern.
                If _Result.IsRight Then
                    ' Columns 5 to 8 on row 4 are E4 through H4, the cells D4 should have been
                    ' filled into. Because the flags are taken from D4, a cell that uses a
                    ' different accepted spelling from D4 still fails.
                    For c = 5 To 8
                        With _Result
                            ' Column 3 with rows 7, 36 and 4 mirrors C7:C36 and C4 in D4. The flags
                            ' follow the AVERAGEIF argument order: criteria range, criterion cell,
                            ' averaged range.
                            .AddResult(xlSheet.Range(GetRangeString(c, 4)).Formula = "=AVERAGEIF(" _
                                          & GetRangeString(3, 7, True, firstArgRowsAbsolute) _
                                          & ":" _
                                          & GetRangeString(3, 36, True, firstArgRowsAbsolute) _
                                          & "," _
                                          & GetRangeString(3, 4, True, secondArgRowsAbsolute) _
                                          & "," _
                                          & GetRangeString(c, 7, False, thirdArgRowsAbsolute) _
                                          & ":" _
                                          & GetRangeString(c, 36, False, thirdArgRowsAbsolute) _
                                          & ")")
                        End With
                    Next
                End If
            Else
                ' A formula that is neither AVERAGEIF nor one of these four AVERAGEIFS forms lands
                ' in the final Else and fails.
                If xlRange.Formula = "=AVERAGEIFS(D7:D36,$C$7:$C$36,$C$4)" Then
                    '範囲は列行ともに相対、検索範囲は絶対、検査値は絶対
                    secondArgRowsAbsolute = True
                    thirdArgRowsAbsolute = True
                    _Result.AddResult(True)
                ElseIf xlRange.Formula = "=AVERAGEIFS(D7:D36,$C7:$C36,$C4)" Then
                    '範囲は列行ともに相対、検索範囲は相対、検査値は相対
                    _Result.AddResult(True)
                ElseIf xlRange.Formula = "=AVERAGEIFS(D$7:D$36,$C$7:$C$36,$C$4)" Then
                    '範囲は行のみ絶対、検索範囲は絶対、検査値は絶対
                    firstArgRowsAbsolute = True
                    secondArgRowsAbsolute = True
                    thirdArgRowsAbsolute = True
                    _Result.AddResult(True)
                ElseIf xlRange.Formula = "=AVERAGEIFS(D$7:D$36,$C7:$C36,$C4)" Then
                    '範囲は行のみ絶対、検索範囲は相対、検査値は相対
                    firstArgRowsAbsolute = True
                    _Result.AddResult(True)
                Else
                    _Result.AddResult(False)
                End If

                ' Same copy check as the AVERAGEIF branch, but with the argument order of
                ' AVERAGEIFS, so the column-c range is built from the first flag.
                If _Result.IsRight Then
                    For c = 5 To 8
                        With _Result
                            ' Here the flags follow the AVERAGEIFS argument order: averaged range,
                            ' criteria range, criterion cell.
                            .AddResult(xlSheet.Range(GetRangeString(c, 4)).Formula = "=AVERAGEIFS(" _
                                      & GetRangeString(c, 7, False, firstArgRowsAbsolute) _
                                      & ":" _
                                      & GetRangeString(c, 36, False, firstArgRowsAbsolute) _
                                      & "," _
                                      & GetRangeString(3, 7, True, secondArgRowsAbsolute) _
                                      & ":" _
                                      & GetRangeString(3, 36, True, secondArgRowsAbsolute) _
                                      & "," _
                                      & GetRangeString(3, 4, True, thirdArgRowsAbsolute) _
                                      & ")")
                        End With
                    Next
                End If
            End If

            ' D3 is above, H5 below, C4 left and I4 right of the filled block D4:H4; the
            ' "=AVERAGEIF" prefix also catches AVERAGEIFS, so copying into any of them in either
            ' form fails.
            If _Result.IsRight Then
                _Result.AddResult(Not BeginWith(xlSheet.Range("D3").Formula, "=AVERAGEIF"))
                _Result.AddResult(Not BeginWith(xlSheet.Range("H5").Formula, "=AVERAGEIF"))
                _Result.AddResult(Not BeginWith(xlSheet.Range("C4").Formula, "=AVERAGEIF"))
                _Result.AddResult(Not BeginWith(xlSheet.Range("I4").Formula, "=AVERAGEIF"))
            End If

        Catch ex As Exception
            ' Reached for COM errors such as a missing sheet, after which no further checks are
            ' added.
            _Result.AddResult(False)
        End Try

        Return _Result.IsRight
    End Function

    ''' <summary>
    ''' Checks the IF/AND formula in I4 and that the surrounding cells were left alone.
    ''' </summary>
    Protected Overrides Function Mark2() As Boolean
        Dim _Result As New clsResult

        Try
            Dim xlSheet As Excel._Worksheet = _Excel.App.ActiveWorkbook.Sheets("表彰")
            Const STR_SUM_FORMULA As String = "=SUM(D4:G4)"

            ' The eight accepted I4 texts are every combination of the two AND operand orders, $
            ' column anchors or none, and comparisons written either way round. Or does not
            ' short-circuit, so Formula is read eight times.
            With _Result
                .AddResult(xlSheet.Range("I4").Formula = "=IF(AND(C4<17,H4>=30),""特別表彰"",""対象外"")" _
                            Or xlSheet.Range("I4").Formula = "=IF(AND(H4>=30,C4<17),""特別表彰"",""対象外"")" _
                            Or xlSheet.Range("I4").Formula = "=IF(AND($C4<17,$H4>=30),""特別表彰"",""対象外"")" _
                            Or xlSheet.Range("I4").Formula = "=IF(AND($H4>=30,$C4<17),""特別表彰"",""対象外"")" _
                            Or xlSheet.Range("I4").Formula = "=IF(AND(17>C4,30<=H4),""特別表彰"",""対象外"")" _
                            Or xlSheet.Range("I4").Formula = "=IF(AND(30<=H4,17>C4),""特別表彰"",""対象外"")" _
                            Or xlSheet.Range("I4").Formula = "=IF(AND(17>$C4,30<=$H4),""特別表彰"",""対象外"")" _
                            Or xlSheet.Range("I4").Formula = "=IF(AND(30<=$H4,17>$C4),""特別表彰"",""対象外"")")

                ' The header text must survive unchanged.
                .AddResult(xlSheet.Range("I3").Formula = "ジュニア表彰")   '書式が崩れている
                .AddResult(xlSheet.Range("I5").Formula = "")   '数式コピーされている

                ' H4 must still hold its original total, so a paste over it fails.
                .AddResult(xlSheet.Range("H4").Formula = STR_SUM_FORMULA)
                ' J4 must be empty, so filling I4 one cell to the right fails.
                .AddResult(xlSheet.Range("J4").Formula = "") '数式コピーされている
            End With
        Catch ex As Exception
            _Result.AddResult(False)
        End Try

        Return _Result.IsRight
    End Function
End Class


''' <summary>
''' Grades a SmartArt exercise using the first shape on the first sheet.
''' </summary>
Public Class Q4_22
    Inherits clsExcelQuest
    Protected Overrides Function Mark1() As Boolean
        Dim _Result As New clsResult

        Try
            Dim ThisSheet As Excel._Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)
            ' Shapes.Item(1) throws when the sheet has no shapes, and that becomes a failure
            ' through the catch.
            Dim ThisShape As Excel.Shape = ThisSheet.Shapes.Item(1)

            ' A non-SmartArt first shape adds a single False instead of reading SmartArt
            ' properties it would not have.
            If ThisShape.Type = Office.MsoShapeType.msoSmartArt Then
                _Result.AddResult(ThisShape.SmartArt.Layout.Name = "ターゲット")
                ' Node texts are compared only when exactly four nodes exist, which avoids an
                ' out-of-range index; nodes are 1-based and must appear in this order.
                If ThisShape.SmartArt.Nodes.Count = 4 Then
                    _Result.AddResult(ThisShape.SmartArt.Nodes(1).TextFrame2.TextRange.Text = "規則正しい生活")
                    _Result.AddResult(ThisShape.SmartArt.Nodes(2).TextFrame2.TextRange.Text = "バランスのよい食事")
                    _Result.AddResult(ThisShape.SmartArt.Nodes(3).TextFrame2.TextRange.Text = "適度な運動")
                    _Result.AddResult(ThisShape.SmartArt.Nodes(4).TextFrame2.TextRange.Text = "十分な睡眠")
                Else
                    _Result.AddResult(False)
                End If

            Else
                _Result.AddResult(False)
            End If
        Catch ex As Exception
            _Result.AddResult(False)
        End Try

        Return _Result.IsRight
    End Function

    ''' <summary>
    ''' Checks the SmartArt style and colour scheme by their names, so the comparison depends on the
    ''' names Excel reports.
    ''' </summary>
    Protected Overrides Function Mark2() As Boolean
        Dim _Result As New clsResult

        Try
            Dim ThisSheet As Excel._Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)
            Dim ThisShape As Excel.Shape = ThisSheet.Shapes.Item(1)

            If ThisShape.Type = Office.MsoShapeType.msoSmartArt Then
                _Result.AddResult(ThisShape.SmartArt.QuickStyle.Name = "パウダー")
                _Result.AddResult(ThisShape.SmartArt.Color.Name = "グラデーション - アクセント 4")
            Else
                _Result.AddResult(False)
            End If
        Catch ex As Exception
            _Result.AddResult(False)
        End Try


        Return _Result.IsRight
    End Function

End Class

''' <summary>
''' Grades conditional formatting: text highlights on F5:F34 in Mark1 and a numeric threshold on
''' H5:H34 in Mark2.
''' </summary>
Public Class Q4_23
    Inherits clsExcelQuest
    Protected Overrides Function Mark1() As Boolean
        Dim _Result As New clsResult
        Dim ThisSheet As Excel._Worksheet

        Try
            ThisSheet = _Excel.App.ActiveWorkbook.Sheets(1)
            ' Element 0 is set once a ツイン rule is seen and element 1 once a シングル rule is seen,
            ' whichever of the two rule kinds was used.
            Dim IsTwin As Boolean() = {False, False}

            ' Every condition on F5:F34 is visited, so duplicates add their checks again. A
            ' condition whose Formula1 matches no case adds no type or colour checks, but it still
            ' faces the extent checks below.
            For Each condition As Excel.FormatCondition In ThisSheet.Range("F5:F34").FormatConditions
                ' Each word is accepted either as a cell-value-equals rule or as a text-contains
                ' rule, and both spellings must use the same fill colour for that word.
                Select Case condition.Formula1
                    Case "=" & Chr(34) & "ツイン" & Chr(34)
                        _Result.AddResult(condition.Type = Excel.XlFormatConditionType.xlCellValue)
                        _Result.AddResult(condition.Operator = Excel.XlFormatConditionOperator.xlEqual)
                        _Result.AddResult(condition.Interior.Color = &HC0FF&)   '黄色
                        _Result.AddResult(condition.Interior.TintAndShade = 0)
                        _Result.AddResult(condition.StopIfTrue = False)
                        IsTwin(0) = True
                    Case "=" & Chr(34) & "シングル" & Chr(34)
                        _Result.AddResult(condition.Type = Excel.XlFormatConditionType.xlCellValue)
                        _Result.AddResult(condition.Operator = Excel.XlFormatConditionOperator.xlEqual)
                        _Result.AddResult(condition.Interior.Color = &H50B4F8)   '薄オレンジ
                        _Result.AddResult(condition.Interior.TintAndShade = 0)
                        _Result.AddResult(condition.StopIfTrue = False)
                        IsTwin(1) = True
                    ' Text-contains rules store a SEARCH formula relative to the top-left cell of
                    ' the applied range, which is why F5 appears here.
                    Case "=NOT(ISERROR(SEARCH(""ツイン"",F5)))"
                        _Result.AddResult(condition.Type = Excel.XlFormatConditionType.xlTextString)
                        _Result.AddResult(condition.Interior.Color = &HC0FF&)   '黄色
                        _Result.AddResult(condition.Interior.TintAndShade = 0)
                        _Result.AddResult(condition.StopIfTrue = False)
                        IsTwin(0) = True
                    Case "=NOT(ISERROR(SEARCH(""シングル"",F5)))"
                        _Result.AddResult(condition.Type = Excel.XlFormatConditionType.xlTextString)
                        _Result.AddResult(condition.Interior.Color = &H50B4F8)   '薄オレンジ
                        _Result.AddResult(condition.Interior.TintAndShade = 0)
                        _Result.AddResult(condition.StopIfTrue = False)
                        IsTwin(1) = True
                End Select

                ' F5:F34 is one column by 30 rows, so these two checks reject a rule applied to a
                ' wider or taller range.
                _Result.AddResult(condition.AppliesTo.Columns.Count = 1)
                _Result.AddResult(condition.AppliesTo.Rows.Count = 30)
            Next
            ' Both words must have a rule; a sheet with only one rule, or with none, fails here.
            _Result.AddResult(IsTwin(0) = True)
            _Result.AddResult(IsTwin(1) = True)

            ' Conditions on E5:E34 or G5:G34 would mean the rule spread into the adjacent columns.
            _Result.AddResult(ThisSheet.Range("E5:E34").FormatConditions.Count = 0)   '同じ書式が適用されている
            _Result.AddResult(ThisSheet.Range("G5:G34").FormatConditions.Count = 0)   '同じ書式が適用されている

            ' F4 and F35 are the cells just outside the data rows, which a rule covering the whole
            ' column would reach.
            _Result.AddResult(ThisSheet.Range("F4").FormatConditions.Count = 0)   '余分な条件が設定されている
            _Result.AddResult(ThisSheet.Range("F35").FormatConditions.Count = 0)   '余分な条件が設定されている
        Catch ex As Exception
            _Result.AddResult(False)
        End Try


        Return _Result.IsRight
    End Function

    Protected Overrides Function Mark2() As Boolean
        Dim _Result As New clsResult

        Try
            Dim ThisSheet As Excel._Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)
            Dim condition As Excel.FormatCondition

            ' Only the first condition on H5:H34 is inspected, and Item(1) throws when there is
            ' none, ending in the catch.
            condition = ThisSheet.Range("H5:H34").FormatConditions.Item(1)
            _Result.AddResult(condition.Type = Excel.XlFormatConditionType.xlCellValue)
            _Result.AddResult(condition.Operator = Excel.XlFormatConditionOperator.xlGreater)
            ' The threshold must be entered as the literal 12000 with the greater-than operator,
            ' so a cell reference or another operator fails.
            _Result.AddResult(condition.Formula1 = "=12000")
            _Result.AddResult(condition.Font.Color = 0)   '黒
            _Result.AddResult(condition.Font.TintAndShade = 0)
            _Result.AddResult(condition.Interior.Color = &HFFFF&)   '黄色
            _Result.AddResult(condition.Interior.TintAndShade = 0)
            _Result.AddResult(condition.StopIfTrue = False)

            ' As in Mark1, the rule must span exactly one column of 30 rows, and the surrounding
            ' cells must stay free of conditions.
            _Result.AddResult(condition.AppliesTo.Columns.Count = 1)
            _Result.AddResult(condition.AppliesTo.Rows.Count = 30)
            _Result.AddResult(ThisSheet.Range("G5:G34").FormatConditions.Count = 0)   '同じ書式が適用されている
            _Result.AddResult(ThisSheet.Range("I5:I34").FormatConditions.Count = 0)   '同じ書式が適用されている

            _Result.AddResult(ThisSheet.Range("H4").FormatConditions.Count = 0)   '余分な条件が設定されている
            _Result.AddResult(ThisSheet.Range("H35").FormatConditions.Count = 0)   '余分な条件が設定されている
        Catch ex As Exception
            _Result.AddResult(False)
        End Try


        Return _Result.IsRight
    End Function
End Class

''' <summary>
''' Grades cell merging and alignment in Mark1 and row hiding in Mark2 on the first sheet.
''' </summary>
Public Class Q4_24
    Inherits clsExcelQuest
    Protected Overrides Function Mark1() As Boolean
        Dim _Result As New clsResult

        Try
            Dim ThisSheet As Excel._Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)

            ' Each of rows 16 to 18 must be merged on its own starting at D, two columns wide and
            ' one row high, with C and F left unmerged on either side.
            For i As Integer = 16 To 18
                _Result.AddResult(ThisSheet.Range("D" & i).HorizontalAlignment = Excel.Constants.xlLeft)   '文字列の配置（左詰め）
                _Result.AddResult(ThisSheet.Range("D" & i).MergeCells)
                ' MergeArea dimensions distinguish one merge per row from a single block over
                ' D16:E18, which would report three rows.
                _Result.AddResult(ThisSheet.Range("D" & i).MergeArea.Columns.Count = 2.0)
                _Result.AddResult(ThisSheet.Range("D" & i).MergeArea.Rows.Count = 1.0)

                '誤解を解消するための回答選択肢　上下揃えの影響を排除するため行全体に適用されているのでは
                _Result.AddResult(ThisSheet.Range("C" & i).MergeCells = False)
                _Result.AddResult(ThisSheet.Range("F" & i).MergeCells = False)
            Next

            '範囲選択して設定すると行全体に適用されてしまう
            _Result.AddResult(ThisSheet.Range("D15").MergeCells = False)
            _Result.AddResult(ThisSheet.Range("D19").MergeCells = False)

            ' Rows 22 to 25 need B merged five columns wide, which is B through F, with A and G
            ' outside it. Alignment is read from D, a cell inside that merged area.
            For i As Integer = 22 To 25
                _Result.AddResult(ThisSheet.Range("D" & i).HorizontalAlignment = Excel.Constants.xlLeft)   '文字列の配置（左詰め）
                _Result.AddResult(ThisSheet.Range("B" & i).MergeCells)
                _Result.AddResult(ThisSheet.Range("B" & i).MergeArea.Columns.Count = 5.0)
                _Result.AddResult(ThisSheet.Range("B" & i).MergeArea.Rows.Count = 1.0)
                _Result.AddResult(ThisSheet.Range("A" & i).MergeCells = False)
                _Result.AddResult(ThisSheet.Range("G" & i).MergeCells = False)
            Next

            ' B21 and B26 must stay unmerged, keeping the merges within rows 22 to 25.
            _Result.AddResult(ThisSheet.Range("B21").MergeCells = False)
            _Result.AddResult(ThisSheet.Range("B26").MergeCells = False)
        Catch ex As Exception
            _Result.AddResult(False)
        End Try
        Return _Result.IsRight
    End Function

    ''' <summary>
    ''' Rows 22 to 25 must be hidden while rows 21 and 26 directly around them stay visible, so
    ''' hiding extra rows fails.
    ''' </summary>
    Protected Overrides Function Mark2() As Boolean
        Dim _Result As New clsResult

        Try
            Dim ThisSheet As Excel._Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)
            _Result.AddResult(ThisSheet.Rows("21").Hidden = False)  '再表示
            _Result.AddResult(ThisSheet.Rows("22").Hidden)  '非表示
            _Result.AddResult(ThisSheet.Rows("23").Hidden)  '非表示
            _Result.AddResult(ThisSheet.Rows("24").Hidden)  '非表示
            _Result.AddResult(ThisSheet.Rows("25").Hidden)  '非表示
            _Result.AddResult(ThisSheet.Rows("26").Hidden = False)  '再表示
        Catch ex As Exception
            _Result.AddResult(False)
        End Try

        Return _Result.IsRight
    End Function
End Class
