' Grades a chart placed on the first worksheet of the active workbook, with each method taking the
' first shape as that chart. Mark1 checks the chart type and series source, and Mark2 checks the
' legend. Mark3 checks whether the chart's top-left and bottom-right corners sit near given cell
' corners. Each check goes into a clsResult, and an exception records False.
Imports Microsoft.Office.Interop

Public Class Q4_05
    Inherits clsExcelQuest

    Protected Overrides Function Mark1() As Boolean
        Dim myResult As New clsResult
        Try
            Dim myWorksheet As Excel.Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)
            Dim myChart As Excel.Chart = CType(myWorksheet.Shapes.Item(1).OLEFormat.Object, Excel.ChartObject).Chart
            myResult.AddResult(myChart.ChartType = Excel.XlChartType.xlXYScatter)
            ' The series formula must match exactly: no name, X values from B4:B23, Y values from
            ' C4:C23, and plot order 1.
            myResult.AddResult(CType(myChart.SeriesCollection(1), Excel.Series).Formula = "=SERIES(,Sheet1!$B$4:$B$23,Sheet1!$C$4:$C$23,1)")
        Catch ex As Exception
            myResult.AddResult(False)
        End Try
        Return myResult.IsRight
    End Function

    Protected Overrides Function Mark2() As Boolean
        Dim myResult As New clsResult
        Try
            Dim myWorksheet As Excel.Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)
            Dim myChart As Excel.Chart = CType(myWorksheet.Shapes.Item(1).OLEFormat.Object, Excel.ChartObject).Chart
            myResult.AddResult(Not myChart.HasLegend)
        Catch ex As Exception
            myResult.AddResult(False)
        End Try
        Return myResult.IsRight
    End Function

    Protected Overrides Function Mark3() As Boolean
        Dim myResult As New clsResult
        Try
            Dim myWorksheet As Excel.Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)
            ' Each tolerance is half the height or width of a neighbouring cell. For example, if
            ' E2 is 18 points tall, the chart's top may lie anywhere from 9 points above to 9
            ' points below the top of E3.
            Dim myDoubleTolaranceHeightOfE2 As Double = myWorksheet.Range("E2").Height / 2
            Dim myDoubleTolaranceWidthOfD2 As Double = myWorksheet.Range("D2").Width / 2
            Dim myDoubleTolaranceHeightOfI16 As Double = myWorksheet.Range("I16").Height / 2
            Dim myDoubleTolaranceWidthOfJ15 As Double = myWorksheet.Range("J15").Width / 2
            With myWorksheet.Shapes.Item(1)
                myResult.AddResult(.Top >= myWorksheet.Range("E3").Top - myDoubleTolaranceHeightOfE2)
                myResult.AddResult(.Top <= myWorksheet.Range("E3").Top + myDoubleTolaranceHeightOfE2)
                myResult.AddResult(.Left >= myWorksheet.Range("E3").Left - myDoubleTolaranceWidthOfD2)
                myResult.AddResult(.Left <= myWorksheet.Range("E3").Left + myDoubleTolaranceWidthOfD2)
                ' The bottom-right corner, computed as top plus height and left plus width, is
                ' matched against the bottom-right corner of I15. The tolerances for this come
                ' from I16 and J15.
                myResult.AddResult(.Top + .Height >= myWorksheet.Range("I15").Top + myWorksheet.Range("I15").Height - myDoubleTolaranceHeightOfI16)
                myResult.AddResult(.Top + .Height <= myWorksheet.Range("I15").Top + myWorksheet.Range("I15").Height + myDoubleTolaranceHeightOfI16)
                myResult.AddResult(.Left + .Width >= myWorksheet.Range("I15").Left + myWorksheet.Range("I15").Width - myDoubleTolaranceWidthOfJ15)
                myResult.AddResult(.Left + .Width <= myWorksheet.Range("I15").Left + myWorksheet.Range("I15").Width + myDoubleTolaranceWidthOfJ15)
            End With
        Catch ex As Exception
            myResult.AddResult(False)
        End Try
        Return myResult.IsRight
    End Function


End Class
