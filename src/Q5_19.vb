' Grades a radar chart on the 個人分析 sheet, taking the first shape as its chart object. Mark1 checks
' the chart type and the exact SERIES formulas of the two series; Mark2 checks legend placement,
' the automatic plot area position, and that no title or data table is shown. Exceptions are
' recorded as failures.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop


Public Class Q5_19
    Inherits clsExcelQuest
    Protected Overrides Function Mark1() As Boolean
        Dim result As New clsResult
        Try
            Dim sheet1 As Excel._Worksheet = _Excel.App.ActiveWorkbook.Sheets("個人分析")
            Dim chartObject1 As Excel.ChartObject
            Dim chart1 As Excel.Chart
            Dim series1 As Excel.Series

            chartObject1 = CType(sheet1.Shapes.Item(1).OLEFormat.Object, Excel.ChartObject)
            chart1 = chartObject1.Chart

            'グラフの種類　　マーカー付きレーダー
            result.AddResult(chart1.ChartType = Excel.XlChartType.xlRadarMarkers)

            '山田のデータ
            series1 = CType(chart1.SeriesCollection(1), Excel.Series)
            ' The formula lists name cell, category labels, values and plot order: B4 names the
            ' series, C3:G3 are the axes, C4:G4 are the values, and the order is 1; the comparison
            ' is exact, so a swapped series order fails.
            result.AddResult("=SERIES(個人分析!$B$4,個人分析!$C$3:$G$3,個人分析!$C$4:$G$4,1)" = series1.Formula)
            '鈴木のデータ
            series1 = CType(chart1.SeriesCollection(2), Excel.Series)
            result.AddResult("=SERIES(個人分析!$B$5,個人分析!$C$3:$G$3,個人分析!$C$5:$G$5,2)" = series1.Formula)
        Catch ex As Exception
            result.AddResult(False)
        End Try
        Return result.IsRight

    End Function

    Protected Overrides Function Mark2() As Boolean
        Dim result As New clsResult
        Try
            Dim sheet1 As Excel._Worksheet = _Excel.App.ActiveWorkbook.Sheets("個人分析")
            Dim chartObject1 As Excel.ChartObject
            Dim chart1 As Excel.Chart

            chartObject1 = CType(sheet1.Shapes.Item(1).OLEFormat.Object, Excel.ChartObject)
            chart1 = chartObject1.Chart

            result.AddResult(chart1.HasLegend)
            ' IncludeInLayout being True means the legend takes its own space rather than
            ' overlapping the plot area.
            result.AddResult(chart1.Legend.IncludeInLayout)
            result.AddResult(chart1.Legend.Position = Excel.XlLegendPosition.xlLegendPositionTop)

            result.AddResult(chart1.PlotArea.Position = Excel.XlChartElementPosition.xlChartElementPositionAutomatic)
            'プロットエリアのサイズのチェックはなし。

            result.AddResult(chart1.HasTitle = False)
            'データテーブルは要求されていない
            result.AddResult(chart1.HasDataTable = False)
        Catch ex As Exception
            result.AddResult(False)
        End Try
        Return result.IsRight
    End Function

End Class
