' Grading checks for spreadsheet exercises 4-15 through 4-20, read from the active workbook
' through the Excel interop object _Excel.App. Each class derives from clsExcelQuest and overrides
' Mark1 to Mark3. Each Mark method records separate Boolean checks in a fresh clsResult and
' returns its IsRight. Any exception during inspection is caught and recorded as False, so it does
' not propagate. Many methods also check neighbouring cells to reject answers that spread past the
' target range. Q4_17 alone keeps state between calls: Mark2 uses the result stored by Mark1, so
' Mark1 must run first after _Initialise.
Imports Microsoft.Office.Core
Imports Excel = Microsoft.Office.Interop.Excel

''' <remarks>4-15 : page setup</remarks>
Public Class Q4_15 : Inherits clsExcelQuest

    ''' <remarks>Check range value</remarks>
    Protected Overrides Function Mark1() As Boolean

        Dim result As New clsResult

        Try

            Dim ws As Excel.Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)

            ' Range.Text is the value as Excel displays it, not the stored value. Cell formatting
            ' therefore counts: a cell holding 0.048 but shown as 0.05 fails this check.
            result.AddResult(CompStr(ws.Range("B17").Text, "0.048"))
            result.AddResult(CompStr(ws.Range("C17").Text, "0.038"))
            result.AddResult(CompStr(ws.Range("D17").Text, "0.028"))
            result.AddResult(CompStr(ws.Range("E17").Text, "0.018"))
            result.AddResult(CompStr(ws.Range("F17").Text, "0.008"))
            result.AddResult(CompStr(ws.Range("A17").Text, "昇給率"))
            ' G17 and B18 must show nothing, which rejects an answer that fills beyond the
            ' expected row or column.
            result.AddResult(CompStr(ws.Range("G17").Text, ""))
            result.AddResult(CompStr(ws.Range("B16").Text, "A"))
            result.AddResult(CompStr(ws.Range("B18").Text, ""))

        Catch ex As Exception
            result.AddResult(False)
        End Try

        Return result.IsRight
    End Function

    ''' <remarks>Check page setup</remarks>
    Protected Overrides Function Mark2() As Boolean

        Dim result As New clsResult

        Try

            With DirectCast(_Excel.App.ActiveWorkbook.Sheets(1), Excel.Worksheet)
                ' These four settings are tested independently on the first sheet, so a failure is
                ' recorded for each setting that is wrong.
                result.AddResult(.PageSetup.PaperSize = Excel.XlPaperSize.xlPaperA4)
                result.AddResult(.PageSetup.Orientation = Excel.XlPageOrientation.xlLandscape)
                result.AddResult(.PageSetup.PrintGridlines)
                result.AddResult(.PageSetup.PrintHeadings)
            End With
        Catch ex As Exception
            result.AddResult(False)
        End Try

        Return result.IsRight
    End Function
End Class


''' <remarks>4-16 : hide/unhide worksheet</remarks>
Public Class Q4_16 : Inherits clsExcelQuest

    ''' <remarks>Book counts</remarks>
    Protected Overrides Function Mark1() As Boolean

        Dim result As New clsResult

        Try
            With _Excel.App.ActiveWorkbook

                ' The workbook must have exactly three worksheets, and each one must be visible;
                ' the visibility is read by position rather than by name.
                result.AddResult(.Worksheets.Count = 3)

                result.AddResult(CType(.Worksheets(1), Excel.Worksheet).Visible)
                result.AddResult(CType(.Worksheets(2), Excel.Worksheet).Visible)
                result.AddResult(CType(.Worksheets(3), Excel.Worksheet).Visible)

            End With

        Catch ex As Exception
            result.AddResult(False)
        End Try

        Return result.IsRight
    End Function

    ''' <remarks>Check comment's text</remarks>
    Protected Overrides Function Mark2() As Boolean

        Dim result As New clsResult

        Try

            With CType(_Excel.App.ActiveWorkbook.Sheets("成分表"), Excel.Worksheet)
                ' If H7 has no comment, .Comment is Nothing and reading .Text throws. The Catch
                ' then records False, so a missing comment fails without a separate check.
                result.AddResult(CompComment(.Range("H7").Comment.Text, "ドコサヘキサエン酸"))
                ' The four cells around H7 must have no comment, which rejects a comment placed on
                ' the wrong cell.
                result.AddResult(IsNothing(.Range("H6").Comment))
                result.AddResult(IsNothing(.Range("H8").Comment))
                result.AddResult(IsNothing(.Range("G7").Comment))
                result.AddResult(IsNothing(.Range("I7").Comment))
            End With

        Catch ex As Exception
            result.AddResult(False)
        End Try

        Return result.IsRight
    End Function

End Class

''' <remarks>4-17 : sparklines</remarks>
Public Class Q4_17 : Inherits clsExcelQuest

    ''' <remarks>
    ''' Add line sparklines
    ''' </remarks>
    Private isMark1Right As Boolean = False
    ''' <summary>
    ''' Clears the stored Mark1 verdict before the base initialisation so a result from an earlier
    ''' round cannot carry into Mark2.
    ''' </summary>
    Protected Overrides Sub _Initialise()
        isMark1Right = False
        MyBase._Initialise()
    End Sub
    ''' <summary>
    ''' Reads the first sparkline group covering N4:N14. It must take its data from B4:M14 and be a
    ''' line type. The cells above, below and to each side must have no sparklines. The verdict is
    ''' stored for Mark2.
    ''' </summary>
    Protected Overrides Function Mark1() As Boolean
        Dim result As New clsResult
        Dim ws As Excel.Worksheet
        Try


            ws = CType(_Excel.App.ActiveWorkbook.Sheets(1), Excel.Worksheet)

            With ws
                ' The count guard avoids indexing an empty collection; the Else branch records the
                ' failure instead.
                If .Range("N4:N14").SparklineGroups.Count >= 1 Then
                    With .Range("N4:N14").SparklineGroups(1)
                        result.AddResult(.SourceData = "B4:M14")
                        result.AddResult(.Type = Excel.XlSparkType.xlSparkLine)
                    End With
                Else
                    result.AddResult(False)
                End If

                result.AddResult(.Range("N3").SparklineGroups.Count <= 0)
                result.AddResult(.Range("N15").SparklineGroups.Count <= 0)
                result.AddResult(.Range("M4:M14").SparklineGroups.Count <= 0)
                result.AddResult(.Range("O4:O14").SparklineGroups.Count <= 0)
            End With


        Catch ex As Exception
            result.AddResult(False)
        End Try
        ' Stored even when an exception was caught, so Mark2 sees False in that case.
        isMark1Right = result.IsRight
        Return result.IsRight
    End Function

    'Vertical axis minimum scale
    Protected Overrides Function Mark2() As Boolean

        Dim result As New clsResult

        Try
            ' Folds in Mark1's stored verdict, so the axis setting only counts when the sparklines
            ' themselves were right. If Mark1 has not run since _Initialise, this is False.
            result.AddResult(isMark1Right)
            With CType(_Excel.App.ActiveWorkbook.Sheets(1), Excel.Worksheet)

                If .Range("N4:N14").SparklineGroups.Count >= 1 Then
                    ' Only the vertical axis minimum of the first group is checked; it must be
                    ' shared across the group.
                    result.AddResult(.Range("N4:N14").SparklineGroups(1).Axes.Vertical.MinScaleType = Excel.XlSparkScale.xlSparkScaleGroup)
                Else
                    result.AddResult(False)
                End If

            End With

        Catch ex As Exception
            result.AddResult(False)
        End Try

        Return result.IsRight
    End Function

    ''' <remarks>Marker</remarks>
    Protected Overrides Function Mark3() As Boolean

        Dim result As New clsResult

        Try
            With CType(_Excel.App.ActiveWorkbook.Sheets(1), Excel.Worksheet)
                If .Range("N4:N14").SparklineGroups.Count >= 1 Then
                    ' Walks rows 4 to 14 one cell at a time. Each cell must belong to exactly one
                    ' sparkline group, and that group must show markers.
                    For rowNo As Integer = 4 To 14
                        result.AddResult(.Range("N" & rowNo).SparklineGroups.Count = 1)
                        result.AddResult(.Range("N" & rowNo).SparklineGroups(1).Points.Markers.Visible)
                    Next
                Else
                    result.AddResult(False)
                End If

                result.AddResult(.Range("N3").SparklineGroups.Count <= 0)
                result.AddResult(.Range("N15").SparklineGroups.Count <= 0)
                result.AddResult(.Range("M4:M14").SparklineGroups.Count <= 0)
                result.AddResult(.Range("O4:O14").SparklineGroups.Count <= 0)
            End With


        Catch ex As Exception
            result.AddResult(False)
        End Try

        Return result.IsRight
    End Function

End Class

''' <remarks>4-18 : Convert highest score</remarks>
Public Class Q4_18 : Inherits clsExcelQuest

    ''' <remarks>Check formula</remarks>
    Protected Overrides Function Mark1() As Boolean

        Dim result As New clsResult
        Dim useAbsoluteReference As Boolean
        Try
            With CType(_Excel.App.ActiveWorkbook.Sheets(1), Excel.Worksheet)

                With .Range("D4")
                    ' D4 may use either plain or row-absolute references, and the style found here
                    ' is remembered. For example, "=MAX(D$7:D$36)" sets useAbsoluteReference to
                    ' True, and the later columns must then use the same $-row form.
                    If CStr(.Formula) = "=MAX(D7:D36)" Then
                        result.AddResult(True)
                        useAbsoluteReference = False
                    ElseIf CStr(.Formula) = "=MAX(D$7:D$36)" Then
                        result.AddResult(True)
                        useAbsoluteReference = True
                    Else
                        result.AddResult(False)
                    End If
                End With


                ' Only when D4 passed are the later columns compared, since the expected formulas
                ' depend on the style taken from D4.
                If result.IsRight Then
                    For colNum As Integer = 5 To 8
                        ' Builds the expected formula for each column number from 5 to 8 with rows
                        ' 7 and 36, using the remembered reference style, and compares it with the
                        ' formula text in row 4 of that column.
                        result.AddResult(CStr(.Range(GetRangeString(colNum, 4)).Formula) = "=MAX(" & _
                    GetRangeString(colNum, 7, False, useAbsoluteReference) & ":" & _
                    GetRangeString(colNum, 36, False, useAbsoluteReference) & ")")
                    Next

                    ' The cells around the answer block must not start with a MAX formula, which
                    ' rejects a fill that went too far.
                    result.AddResult(Not BeginWith(CStr(.Range("I4").Formula), "=MAX"))
                    result.AddResult(Not BeginWith(CStr(.Range("C4").Formula), "=MAX"))
                    result.AddResult(Not BeginWith(CStr(.Range("D3").Formula), "=MAX"))
                    result.AddResult(Not BeginWith(CStr(.Range("D5").Formula), "=MAX"))

                End If

            End With

        Catch ex As Exception
            result.AddResult(False)
        End Try

        Return result.IsRight
    End Function

    'Check conditional formatting
    Protected Overrides Function Mark2() As Boolean

        Dim result As New clsResult

        Try
            With CType(_Excel.App.ActiveWorkbook.Sheets(1), Excel.Worksheet)
                ' Only the first conditional format on A7:H36 is examined. If there is none,
                ' indexing throws and the Catch records failure.
                Dim fc As Excel.FormatCondition = CType(.Range("A7:H36").FormatConditions(1), Excel.FormatCondition)

                result.AddResult(fc.Type = Excel.XlFormatConditionType.xlExpression)
                ' The column is fixed and the row is relative, so each row of the block tests its
                ' own H value against 30.
                result.AddResult(fc.Formula1 = "=$H7>=30")
                ' The interior colour must be exactly 0.
                result.AddResult(CType(fc.Interior.Color, Integer) = 0)
                result.AddResult(Not fc.StopIfTrue)
                result.AddResult(CType(fc.Font.Bold, Boolean))
                result.AddResult(Not CType(fc.Font.Italic, Boolean))
                ' Eight columns by thirty rows matches A7:H36, so a rule applied to a smaller or
                ' larger area fails.
                result.AddResult(fc.AppliesTo.Columns.Count = 8)
                result.AddResult(fc.AppliesTo.Rows.Count = 30)

                ' The neighbouring ranges must have no conditions, which rejects a rule placed
                ' over extra rows or columns.
                result.AddResult(.Range("A6:F6").FormatConditions.Count = 0)
                result.AddResult(.Range("A37:F37").FormatConditions.Count = 0)
                result.AddResult(.Range("I7:I36").FormatConditions.Count = 0)

            End With

        Catch ex As Exception
            result.AddResult(False)
        End Try

        Return result.IsRight
    End Function

End Class


''' <remarks>4-19 : Convert</remarks>
Public Class Q4_19 : Inherits clsExcelQuest

    Protected Overrides Function Mark1() As Boolean

        Dim result As New clsResult

        Try
            With _Excel.App.ActiveWorkbook
                ' The named built-in style is modified in place. A missing style ends in either
                ' the Else branch or the Catch, and both record failure.
                Dim s As Excel.Style = .Styles("ハイパーリンク")
                If Not IsNothing(s) Then
                    result.AddResult(CStr(s.Font.Name) = "HG丸ｺﾞｼｯｸM-PRO")
                    ' The font size is compared as a Double against exactly 10.
                    result.AddResult(CDbl(s.Font.Size) = 10)
                Else
                    result.AddResult(False)
                End If
            End With

        Catch ex As Exception
            result.AddResult(False)
        End Try

        Return result.IsRight
    End Function

    'Check print titles
    Protected Overrides Function Mark2() As Boolean

        Dim result As New clsResult

        Try
            With CType(_Excel.App.ActiveWorkbook.Sheets("申込状況"), Excel.Worksheet)
                ' Column A must repeat on each printed page, and no title rows may be set.
                result.AddResult(CStr(.PageSetup.PrintTitleColumns) = "$A:$A")
                result.AddResult(CStr(.PageSetup.PrintTitleRows) = "")
            End With

        Catch ex As Exception
            result.AddResult(False)
        End Try

        Return result.IsRight
    End Function

    Protected Overrides Function Mark3() As Boolean

        Dim result As New clsResult

        Try
            Dim wsTo As Excel.Worksheet = _Excel.App.ActiveWorkbook.Sheets("開始日一覧")
            Dim wsFrom As Excel.Worksheet = _Excel.App.ActiveWorkbook.Sheets("講座一覧")
            ' This covers 35 rows times 2 columns. Every cell must be a link to the same address
            ' on the source sheet.
            For rowNum As Integer = 4 To 38
                For colNum As Integer = 2 To 3
                    Dim rangeString As String = GetRangeString(colNum, rowNum)
                    ' The expected formula is built from the same address on both sheets. For
                    ' example, B4 on the target sheet must hold "=講座一覧!B4".
                    result.AddResult(CStr(wsTo.Range(rangeString).Formula) = "=講座一覧!" & rangeString)
                    ' Even-numbered rows must also not match the source cell under
                    ' CompRangeStatuses.All.
                    If rowNum Mod 2 = 0 Then
                        result.AddResult(Not CompRange(wsTo.Range(rangeString), wsFrom.Range(rangeString), CompRangeStatuses.All))
                    End If
                Next
            Next

            ' B3 must keep its header text. C39, A4 and D38 lie just outside the linked block and
            ' must stay empty, which rejects links copied too far.
            result.AddResult(CStr(wsTo.Range("B3").Formula) = "講座番号")
            result.AddResult(CStr(wsTo.Range("C39").Formula) = "")
            result.AddResult(CStr(wsTo.Range("A4").Formula) = "")
            result.AddResult(CStr(wsTo.Range("D38").Formula) = "")


        Catch ex As Exception
            result.AddResult(False)
        End Try

        Return result.IsRight
    End Function

End Class

''' <remarks>4-20 : Number format</remarks>
Public Class Q4_20 : Inherits clsExcelQuest
    Protected Overrides Function Mark1() As Boolean

        Dim result As New clsResult

        Try
            With CType(_Excel.App.ActiveWorkbook.Sheets(1), Excel.Worksheet)
                ' All of D3:D13 is checked as one range; the four cells around it must not carry
                ' the format.
                result.AddResult(_IsCorrectNumberFormat(.Range("D3:D13")))

                result.AddResult(Not _IsCorrectNumberFormat(.Range("D2")))
                result.AddResult(Not _IsCorrectNumberFormat(.Range("D14")))
                result.AddResult(Not _IsCorrectNumberFormat(.Range("C3")))
                result.AddResult(Not _IsCorrectNumberFormat(.Range("E13")))
            End With
        Catch ex As Exception
            result.AddResult(False)
        End Try

        Return result.IsRight
    End Function
    ''' <summary>
    ''' Splits the local number format on semicolons and accepts one or two sections. The first
    ''' section must equal one of the two listed format strings, with or without the [$-411] prefix.
    ''' A three-section format fails in the Else branch.
    ''' </summary>
    Private Function _IsCorrectNumberFormat(ByVal range As Excel.Range) As Boolean
        Dim result As New clsResult
        Dim s() As String = CType(range.NumberFormatLocal, String).Split(";"c)

        If s.Length >= 1 And s.Length <= 2 Then
            result.AddResult(s(0) = "[$-411]ggge""年""m""月""d""日""" Or s(0) = "ggge""年""m""月""d""日""")
        Else
            result.AddResult(False)
        End If

        Return result.IsRight
    End Function

    ''' <remarks>Check pattern</remarks>
    Protected Overrides Function Mark2() As Boolean

        Dim result As New clsResult

        ' Either of the two formats is accepted as a correct answer.
        Dim formats() As String = New String() {"0""人""", "#""人"""}
        Try
            With CType(_Excel.App.ActiveWorkbook.Sheets(1), Excel.Worksheet)

                Dim isHappened As Boolean = False
                ' Each candidate is tested in turn with its own clsResult. B18:F18 must use that
                ' format and the four neighbouring cells must not. The first candidate that passes
                ' sets isHappened and ends the loop.
                For Each formatText As String In formats

                    Dim r As New clsResult
                    r.AddResult(CStr(.Range("B18:F18").NumberFormat) = formatText)

                    r.AddResult(CStr(.Range("B17").NumberFormat) <> formatText)
                    r.AddResult(CStr(.Range("F19").NumberFormat) <> formatText)
                    r.AddResult(CStr(.Range("A18").NumberFormat) <> formatText)
                    r.AddResult(CStr(.Range("G18").NumberFormat) <> formatText)

                    If r.IsRight Then
                        isHappened = True
                        Exit For
                    End If
                Next

                result.AddResult(isHappened)

            End With

        Catch ex As Exception
            result.AddResult(False)
        End Try

        Return result.IsRight
    End Function

    Protected Overrides Function Mark3() As Boolean

        Dim result As New clsResult

        Try
            With _Excel.App.ActiveWorkbook
                ' Reads the named custom document property. A Nothing result is recorded as
                ' failure rather than compared.
                Dim docAuthor As String = GetDocumentPropertyValue(.CustomDocumentProperties, "最終確認者")
                If Not IsNothing(docAuthor) Then
                    ' The property value must equal a fixed name exactly.
                    result.AddResult(docAuthor = "山田花子")
                Else
                    result.AddResult(False)
                End If

            End With

        Catch ex As Exception
            result.AddResult(False)
        End Try

        Return result.IsRight
    End Function
End Class
