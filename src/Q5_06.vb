' Checks a chart exercise by taking the first shape on the first sheet as an embedded chart and
' inspecting its first series. Mark1 compares the series formula text, and Mark2 checks the data
' label settings. A missing shape, or a shape that is not a chart, throws and is recorded as
' False.
Imports Microsoft.VisualBasic
Imports System
Imports Microsoft.Office.Interop
Imports MOS2010.clsOfficeQuest

Public Class Q5_06 : Inherits clsExcelQuest
    '①
    Protected Overrides Function Mark1() As Boolean
        Dim oRes As New clsResult()

        Try
            Dim objWs As Excel.Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)
            Dim objChartObj As Excel.ChartObject
            Dim objSeries As Excel.Series

            objChartObj = objWs.Shapes.Item(1).OLEFormat.Object
            objSeries = objChartObj.Chart.SeriesCollection(1)

            ' This is an exact string match: no series name, categories B4:B17, values G4:G17,
            ' plot order 1. The same ranges written any other way fail.
            oRes.AddResult(objSeries.Formula = "=SERIES(,Sheet1!$B$4:$B$17,Sheet1!$G$4:$G$17,1)")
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
            Dim objChartObj As Excel.ChartObject
            Dim objSeries As Excel.Series
            Dim objDataLabels As Excel.DataLabels

            objChartObj = objWs.Shapes.Item(1).OLEFormat.Object
            objSeries = objChartObj.Chart.SeriesCollection(1)
            objDataLabels = objSeries.DataLabels

            ' 分類名チェックボックスのチェックがオフ
            oRes.AddResult(Not objDataLabels.ShowCategoryName)
            ' 値チェックボックスのチェックがオフ
            oRes.AddResult(Not objDataLabels.ShowValue)
            ' パーセンテージチェックボックスのチェックがオン
            oRes.AddResult(objDataLabels.ShowPercentage)
            ' 数値の書式コードが0.0%
            oRes.AddResult(objDataLabels.NumberFormat = "0.0%")
            ' Both the invariant format and the locale-specific format must read 0.0%, so a format
            ' that only looks similar fails.
            oRes.AddResult(CStr(objDataLabels.NumberFormatLocal) = "0.0%")

        Catch ex As Exception
            oRes.AddResult(False)
        End Try

        Return oRes.IsRight

    End Function

End Class
