Imports Microsoft.Office.Interop.Excel

Public Class Q2_05
    Inherits clsExcelQuest

    ''' <summary>
    ''' Grades a chart built from 担当者別売上集計. Mark1 finds the chart and passes it to _MarkChart, which
    ''' checks the chart type and the first series. The chart is the first chart sheet, or, when
    ''' there is no chart sheet, the first shape on that worksheet read as an embedded chart. Mark2
    ''' requires exactly one chart sheet in the workbook.
    ''' </summary>
    Protected Overrides Function Mark1() As Boolean
        Dim myResult As New clsResult

        Try
            Dim workbook = _Excel.App.ActiveWorkbook
            Dim sheetValue As _Worksheet = workbook.Sheets("担当者別売上集計")

            Dim chart As Chart
            If workbook.Charts.Count <= 0 Then
                ' With no chart sheets, Shapes.Item(1) must be a ChartObject. Otherwise the
                ' DirectCast throws and False is recorded.
                chart = DirectCast(sheetValue.Shapes.Item(1).OLEFormat.Object, ChartObject).Chart
            Else
                chart = _Excel.App.ActiveWorkbook.Charts(1)
            End If

            myResult.AddResult(Me._MarkChart(chart))
        Catch ex As Exception
            myResult.AddResult(False)
        End Try
        Return myResult.IsRight
    End Function
    Protected Overrides Function Mark2() As Boolean
        Dim myResult As New clsResult
        Try
            Dim workbook = _Excel.App.ActiveWorkbook
            myResult.AddResult(workbook.Charts.Count = 1)

        Catch ex As Exception
            myResult.AddResult(False)
        End Try
        Return myResult.IsRight
    End Function

    Private Function _MarkChart(ByVal chart As Chart) As Boolean
        Dim myResult As New clsResult
        Try
            myResult.AddResult(chart.ChartType = XlChartType.xlCylinderBarClustered)
            Dim seri As Series = chart.SeriesCollection(1)
            ' The series formula must name B3 as the title, A4:A9 as the categories and B4:B9 as
            ' the values, plotted first.
            myResult.AddResult(seri.Formula = "=SERIES(担当者別売上集計!$B$3,担当者別売上集計!$A$4:$A$9,担当者別売上集計!$B$4:$B$9,1)")
        Catch ex As Exception
            myResult.AddResult(False)
        End Try
        Return myResult.IsRight
    End Function

End Class
