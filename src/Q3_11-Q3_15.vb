' Grading checks for five spreadsheet exercises, one class per exercise, each inspecting the
' workbook open in the shared Excel instance held by the inherited _Excel member. Each Mark method
' builds a fresh clsResult, adds one Boolean per inspected property, and returns its IsRight
' value. Every check sits inside a Try block whose Catch adds False, so a missing sheet, shape or
' pane records a failing entry rather than escaping the method. Q3_12 also changes an application
' setting in AfterLoad and puts it back in BeforeClose.
Imports System.Windows.Forms
Imports Microsoft.Office.Interop

Public Class Q3_11
    Inherits clsExcelQuest
    ''' <summary>
    ''' Compares the displayed Text of cells on the first sheet, so number formatting counts:
    ''' "307,200" only matches when a thousands separator is shown. The inspected cells step one row
    ''' and one column at a time (A6, B7 … J15), then wrap back to column A, so ten columns of three
    ''' data rows are sampled, ending at A36.
    ''' </summary>
    Protected Overrides Function Mark1() As Boolean
        Dim rslt As New clsResult
        Try
            With CType(_Excel.App.ActiveWorkbook.Sheets(1), Excel.Worksheet)
                rslt.AddResult(.Range("A6").Text = "1月3日")
                rslt.AddResult(.Range("B7").Text = "月")
                rslt.AddResult(.Range("C8").Text = "280")
                rslt.AddResult(.Range("D9").Text = "326")
                rslt.AddResult(.Range("E10").Text = "82")
                rslt.AddResult(.Range("F11").Text = "307,200")
                rslt.AddResult(.Range("G12").Text = "25,800")
                rslt.AddResult(.Range("H13").Text = "129,600")
                rslt.AddResult(.Range("I14").Text = "79,200")
                rslt.AddResult(.Range("J15").Text = "処理済")
                rslt.AddResult(.Range("A16").Text = "1月8日")
                rslt.AddResult(.Range("B17").Text = "日")
                rslt.AddResult(.Range("C18").Text = "62")
                rslt.AddResult(.Range("D19").Text = "32")
                rslt.AddResult(.Range("E20").Text = "133")
                rslt.AddResult(.Range("F21").Text = "50,400")
                rslt.AddResult(.Range("G22").Text = "18,600")
                rslt.AddResult(.Range("H23").Text = "337,200")
                rslt.AddResult(.Range("I24").Text = "69,600")
                rslt.AddResult(.Range("J25").Text = "未処理")
                rslt.AddResult(.Range("A26").Text = "1月20日")
                rslt.AddResult(.Range("B27").Text = "金")
                rslt.AddResult(.Range("C28").Text = "56")
                rslt.AddResult(.Range("D29").Text = "78")
                rslt.AddResult(.Range("E30").Text = "367")
                rslt.AddResult(.Range("F31").Text = "69,600")
                rslt.AddResult(.Range("G32").Text = "73,200")
                rslt.AddResult(.Range("H33").Text = "159,600")
                rslt.AddResult(.Range("I34").Text = "147,600")
                rslt.AddResult(.Range("J35").Text = "処理済")
                rslt.AddResult(.Range("A36").Text = "1月31日")
            End With
        Catch ex As Exception
            rslt.AddResult(False)
        End Try
        Return rslt.IsRight
    End Function
    ''' <summary>
    ''' The print area must be exactly this absolute address string, so a relative or differently
    ''' written range fails even when it covers the same cells.
    ''' </summary>
    Protected Overrides Function Mark2() As Boolean
        Dim rslt As New clsResult
        Try
            With CType(_Excel.App.ActiveWorkbook.Sheets(1), Excel.Worksheet).PageSetup
                rslt.AddResult(.PrintArea = "$A$1:$H$36")
            End With
        Catch ex As Exception
            rslt.AddResult(False)
        End Try
        Return rslt.IsRight
    End Function
End Class
Public Class Q3_12
    Inherits clsExcelQuest

    ''' <summary>
    ''' Holds the user's SheetsInNewWorkbook value from before AfterLoad so BeforeClose can restore
    ''' it; it stays zero if BeforeClose runs without AfterLoad having run first.
    ''' </summary>
    Dim _TmpSheetsInNewWorkbook As Integer

    ''' <summary>
    ''' Forces the new-workbook sheet count to a known starting value of 3 before the exercise
    ''' begins, so Mark2 can tell whether the user changed it.
    ''' </summary>
    Public Overrides Sub AfterLoad()
        _TmpSheetsInNewWorkbook = _Excel.App.SheetsInNewWorkbook
        _Excel.App.SheetsInNewWorkbook = 3
        MyBase.AfterLoad()
    End Sub

    ''' <summary>
    ''' Restores the saved setting before the base close logic runs, so the forced value does not
    ''' stay on the user's Excel after the exercise.
    ''' </summary>
    Public Overrides Sub BeforeClose()
        _Excel.App.SheetsInNewWorkbook = _TmpSheetsInNewWorkbook
        MyBase.BeforeClose()
    End Sub

    Protected Overrides Function Mark1() As Boolean
        Dim rslt As New clsResult
        Try
            With CType(_Excel.App.ActiveWorkbook.Sheets(1), Excel.Worksheet)
                ' Only the first shape on the sheet is inspected; any other shapes are ignored.
                rslt.AddResult(.Shapes.Range(1).AutoShapeType = Microsoft.Office.Core.MsoAutoShapeType.msoShapeRectangle)
            End With
        Catch ex As Exception
            rslt.AddResult(False)
        End Try
        Return rslt.IsRight
    End Function
    ''' <summary>
    ''' Passes only when the user has changed the application option from the 3 set in AfterLoad to
    ''' 4. Because BeforeClose restores the old value, this must be read before closing.
    ''' </summary>
    Protected Overrides Function Mark2() As Boolean
        Dim rslt As New clsResult
        Try
            rslt.AddResult(_Excel.App.SheetsInNewWorkbook = 4)
        Catch ex As Exception
            rslt.AddResult(False)
        End Try
        Return rslt.IsRight
    End Function
End Class
Public Class Q3_13
    Inherits clsExcelQuest
    Protected Overrides Function Mark1() As Boolean
        Dim rslt As New clsResult
        Try
            With CType(_Excel.App.ActiveWorkbook.Sheets(1), Excel.Worksheet)
                rslt.AddResult(.Range("G2").Text = "大人入場料")
                rslt.AddResult(.Range("H2").Text = "1,200")
                rslt.AddResult(.Range("G3").Text = "子供入場料")
                rslt.AddResult(.Range("H3").Text = "600")
                ' For the label and value cells G2:H3, each cell must have thin, continuous,
                ' colour-0 borders. Column G must carry the fill colour 14470546 and column H a
                ' white fill.
                rslt.AddResult(.Range("G2").Borders.Weight = Excel.XlBorderWeight.xlThin)
                rslt.AddResult(.Range("G2").Borders.Color = 0)
                rslt.AddResult(.Range("G2").Borders.LineStyle = Excel.XlLineStyle.xlContinuous)
                rslt.AddResult(.Range("G2").Interior.Color = 14470546)
                rslt.AddResult(.Range("H2").Borders.Weight = Excel.XlBorderWeight.xlThin)
                rslt.AddResult(.Range("H2").Borders.Color = 0)
                rslt.AddResult(.Range("H2").Borders.LineStyle = Excel.XlLineStyle.xlContinuous)
                rslt.AddResult(.Range("H2").Interior.Color = Excel.XlRgbColor.rgbWhite)

                rslt.AddResult(.Range("G3").Borders.Weight = Excel.XlBorderWeight.xlThin)
                rslt.AddResult(.Range("G3").Borders.Color = 0)
                rslt.AddResult(.Range("G3").Borders.LineStyle = Excel.XlLineStyle.xlContinuous)
                rslt.AddResult(.Range("G3").Interior.Color = 14470546)
                rslt.AddResult(.Range("H3").Borders.Weight = Excel.XlBorderWeight.xlThin)
                rslt.AddResult(.Range("H3").Borders.Color = 0)
                rslt.AddResult(.Range("H3").Borders.LineStyle = Excel.XlLineStyle.xlContinuous)
                rslt.AddResult(.Range("H3").Interior.Color = Excel.XlRgbColor.rgbWhite)

                ' The block I1:J2 beside the table must stay empty, with no border line style and
                ' a white fill, so formatting that spills outside G2:H3 fails.
                rslt.AddResult(.Range("I1").Text = "")
                rslt.AddResult(.Range("J1").Text = "")
                rslt.AddResult(.Range("I2").Text = "")
                rslt.AddResult(.Range("J2").Text = "")

                rslt.AddResult(.Range("I1").Borders.Weight = Excel.XlBorderWeight.xlThin)
                rslt.AddResult(.Range("I1").Borders.Color = 0)
                rslt.AddResult(.Range("I1").Borders.LineStyle = Excel.XlLineStyle.xlLineStyleNone)
                rslt.AddResult(.Range("I1").Interior.Color = Excel.XlRgbColor.rgbWhite)

                rslt.AddResult(.Range("J1").Borders.Weight = Excel.XlBorderWeight.xlThin)
                rslt.AddResult(.Range("J1").Borders.Color = 0)
                rslt.AddResult(.Range("J1").Borders.LineStyle = Excel.XlLineStyle.xlLineStyleNone)
                rslt.AddResult(.Range("J1").Interior.Color = Excel.XlRgbColor.rgbWhite)

                rslt.AddResult(.Range("I2").Borders.Weight = Excel.XlBorderWeight.xlThin)
                rslt.AddResult(.Range("I2").Borders.Color = 0)
                rslt.AddResult(.Range("I2").Borders.LineStyle = Excel.XlLineStyle.xlLineStyleNone)
                rslt.AddResult(.Range("I2").Interior.Color = Excel.XlRgbColor.rgbWhite)

                rslt.AddResult(.Range("J2").Borders.Weight = Excel.XlBorderWeight.xlThin)
                rslt.AddResult(.Range("J2").Borders.Color = 0)
                rslt.AddResult(.Range("J2").Borders.LineStyle = Excel.XlLineStyle.xlLineStyleNone)
                rslt.AddResult(.Range("J2").Interior.Color = Excel.XlRgbColor.rgbWhite)
            End With
        Catch ex As Exception
            rslt.AddResult(False)
        End Try
        Return rslt.IsRight
    End Function
    Protected Overrides Function Mark2() As Boolean
        Dim rslt As New clsResult
        Try
            Dim condition As Excel.FormatCondition
            With CType(_Excel.App.ActiveWorkbook.Sheets(1), Excel.Worksheet)
                ' Exactly one rule must apply to J6:J36. The range address is not case-sensitive,
                ' so "j36" and "J36" name the same cell. With zero rules or two, a single False is
                ' recorded and the rule details are skipped.
                If .Range("J6:j36").FormatConditions.Count = 1 Then
                    condition = CType(.Range("J6:J36").FormatConditions.Item(1), Excel.FormatCondition)
                    rslt.AddResult(condition.Type = Excel.XlFormatConditionType.xlCellValue)
                    ' The rule must compare cell values for equality with the same text that Mark1
                    ' of Q3_11 expects in J25, with bold, non-italic font and the colour value
                    ' &HFF.
                    rslt.AddResult(condition.Formula1 = "=""未処理""")
                    rslt.AddResult(condition.Operator = Excel.XlFormatConditionOperator.xlEqual)
                    rslt.AddResult(condition.StopIfTrue = False)
                    rslt.AddResult(condition.Font.Bold)
                    rslt.AddResult(condition.Font.Italic = False)
                    rslt.AddResult(condition.Font.Color = &HFF)
                    rslt.AddResult(condition.Font.TintAndShade = 0.0)
                    ' AppliesTo must be one column by 36 − 6 + 1 = 31 rows, matching J6:J36
                    ' exactly.
                    rslt.AddResult(condition.AppliesTo.Columns.Count = 1)
                    rslt.AddResult(condition.AppliesTo.Rows.Count = 31)
                Else
                    rslt.AddResult(False)
                End If

                ' The cells just above, below, left and right of the target range must have no
                ' rules, which catches a rule applied to a larger area.
                rslt.AddResult(.Range("J5").FormatConditions.Count = 0)
                rslt.AddResult(.Range("J37").FormatConditions.Count = 0)
                rslt.AddResult(.Range("I6").FormatConditions.Count = 0)
                rslt.AddResult(.Range("K6").FormatConditions.Count = 0)

            End With
        Catch ex As Exception
            rslt.AddResult(False)
        End Try
        Return rslt.IsRight
    End Function
End Class
Public Class Q3_14
    Inherits clsExcelQuest
    Protected Overrides Function Mark1() As Boolean
        Dim rslt As New clsResult
        Try
            ' Reading Shapes.Item(1) on an empty sheet would throw, so an empty sheet is checked
            ' first and records a single False. If the first shape is not a chart, reading .Chart
            ' throws and the Catch records the failure.
            If CType(_Excel.App.ActiveWorkbook.Sheets("観測記録"), Excel.Worksheet).Shapes.Count > 0 Then
                With CType(_Excel.App.ActiveWorkbook.Sheets("観測記録"), Excel.Worksheet).Shapes.Item(1)
                    rslt.AddResult(.Chart.ChartType = Excel.Constants.xlCombination)
                    rslt.AddResult(CType(.Chart.SeriesCollection, Excel.SeriesCollection).Count = 2)
                    ' Each SERIES formula encodes the name cell, the category range A4:A15, the
                    ' value range, and the plot order. Series 1 must take its values from column B
                    ' and series 2 from column F, in that order.
                    rslt.AddResult(CType(.Chart.SeriesCollection, Excel.SeriesCollection).Item(1).Formula = "=SERIES(観測記録!$B$3,観測記録!$A$4:$A$15,観測記録!$B$4:$B$15,1)")
                    rslt.AddResult(CType(.Chart.SeriesCollection, Excel.SeriesCollection).Item(2).Formula = "=SERIES(観測記録!$F$3,観測記録!$A$4:$A$15,観測記録!$F$4:$F$15,2)")
                End With
                ' Sheets also counts chart sheets, while Worksheets does not. Both being 1 means
                ' the chart was not moved to its own sheet and no extra worksheet remains.
                rslt.AddResult(_Excel.App.ActiveWorkbook.Sheets.Count = 1)
                rslt.AddResult(_Excel.App.ActiveWorkbook.Worksheets.Count = 1)
            Else
                rslt.AddResult(False)
            End If
        Catch ex As Exception
            rslt.AddResult(False)
        End Try
        Return rslt.IsRight
    End Function
End Class
Public Class Q3_15
    Inherits clsExcelQuest
    Protected Overrides Function Mark1() As Boolean
        Dim rslt As New clsResult
        Try
            With CType(_Excel.App.ActiveWorkbook.Sheets(1), Excel.Worksheet)
                ' Columns B through F must all be visible. Each column is read as its own Range,
                ' so a single hidden column fails its own check.
                rslt.AddResult(Not CType(.Columns("B"), Excel.Range).Hidden)
                rslt.AddResult(Not CType(.Columns("C"), Excel.Range).Hidden)
                rslt.AddResult(Not CType(.Columns("D"), Excel.Range).Hidden)
                rslt.AddResult(Not CType(.Columns("E"), Excel.Range).Hidden)
                rslt.AddResult(Not CType(.Columns("F"), Excel.Range).Hidden)
            End With
        Catch ex As Exception
            rslt.AddResult(False)
        End Try
        Return rslt.IsRight
    End Function
    Protected Overrides Function Mark2() As Boolean
        Dim rslt As New clsResult
        Try
            ' Inspects the active window's panes rather than a worksheet, so the result depends on
            ' which window is active when marking runs.
            With _Excel.App.ActiveWindow
                ' No horizontal split and no frozen panes, together with exactly two panes, means
                ' the window must be split vertically only.
                rslt.AddResult(.SplitRow = 0)
                rslt.AddResult(Not .FreezePanes)
                If .Panes.Count = 2 Then
                    ' The left pane must show column 2 (B). With a ScrollColumn of 1 and 5 visible
                    ' columns, the last visible column is 1 + 5 − 1 = 5, which is at least 2, so
                    ' it passes.
                    rslt.AddResult(.Panes(1).ScrollColumn <= 2)
                    rslt.AddResult((.Panes(1).ScrollColumn + .Panes(1).VisibleRange.Columns.Count - 1) >= 2)
                    ' The right pane must show column 9 (I). With a ScrollColumn of 7 and 4
                    ' visible columns, the last is 7 + 4 − 1 = 10; since 7 ≤ 9 and 10 ≥ 9, it
                    ' passes.
                    rslt.AddResult(.Panes(2).ScrollColumn <= 9)
                    rslt.AddResult((.Panes(2).ScrollColumn + .Panes(2).VisibleRange.Columns.Count - 1) >= 9)
                Else
                    rslt.AddResult(False)
                End If
            End With
        Catch ex As Exception
            rslt.AddResult(False)
        End Try
        Return rslt.IsRight
    End Function
End Class
