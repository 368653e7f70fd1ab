' Grades a worksheet task on sparklines and header and footer margins. Opening and closing the
' workbook are wrapped so that a shared CustomMargin instance is escaped beforehand and restored
' afterwards. Each Mark method reads the first sheet of the active workbook and feeds every check
' into a clsResult. It returns that object's IsRight verdict, and any exception records a single
' False instead.
Imports Microsoft.Office.Interop

Public Class Q3_25
    Inherits clsExcelQuest

    Private _TmpCustomMargin As New CustomMargin

    Public Overrides Sub BeforeOpen()
        ' Escape runs before the base open logic, and its counterpart Restore runs in AfterClose
        ' before the base close logic.
        _TmpCustomMargin.Escape(True)
        MyBase.BeforeOpen()
    End Sub

    Public Overrides Sub AfterClose()
        _TmpCustomMargin.Restore()
        MyBase.AfterClose()
    End Sub

    Protected Overrides Function Mark1() As Boolean
        Dim myResult As New clsResult
        Try
            Dim myWorksheet As Excel.Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)
            ' Only the first sparkline group that covers G4 is inspected, and all of its line and
            ' marker settings must match the fixed values.
            Dim mySparklineGroup As Excel.SparklineGroup = myWorksheet.Range("G4").SparklineGroups(1)
            myResult.AddResult(mySparklineGroup.Type = Excel.XlSparkType.xlSparkLine)
            myResult.AddResult(mySparklineGroup.LineWeight = 0.75)
            myResult.AddResult(mySparklineGroup.SeriesColor.Color = 6250335)
            myResult.AddResult(mySparklineGroup.SeriesColor.ThemeColor = 0)
            myResult.AddResult(mySparklineGroup.SeriesColor.TintAndShade = 0)
            myResult.AddResult(mySparklineGroup.Points.Markers.Color.Color = 7798999)
            myResult.AddResult(mySparklineGroup.Points.Markers.Visible)
        Catch ex As Exception
            myResult.AddResult(False)
        End Try
        Return myResult.IsRight
    End Function

    Protected Overrides Function Mark2() As Boolean
        Dim myResult As New clsResult
        Try
            Dim myWorksheet As Excel.Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)
            ' Margins are compared in points inside a 0.01-wide window rather than by equality, so
            ' a value stored with floating-point rounding still passes.
            myResult.AddResult(myWorksheet.PageSetup.HeaderMargin >= 31.18)
            myResult.AddResult(myWorksheet.PageSetup.HeaderMargin <= 31.19)
            myResult.AddResult(myWorksheet.PageSetup.FooterMargin >= 36.85)
            myResult.AddResult(myWorksheet.PageSetup.FooterMargin <= 36.86)
        Catch ex As Exception
            myResult.AddResult(False)
        End Try
        Return myResult.IsRight
    End Function
End Class
