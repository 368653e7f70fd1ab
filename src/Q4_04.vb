' Grades a data-bar conditional format on column H and the print setup of Sheet1, and switches off
' full-screen display when the workbook closes. Mark1 inspects the format on the first sheet of
' the active workbook. Mark2 walks every worksheet in the application's Worksheets collection and
' compares page settings and the active window's view.
Imports Microsoft.Office.Interop

Public Class Q4_04
    Inherits clsExcelQuest
    Public Overrides Sub AfterClose()
        ' Full screen is an application-wide setting, so it is cleared before the base close logic
        ' runs.
        _Excel.App.DisplayFullScreen = False
        MyBase.AfterClose()
    End Sub

    Protected Overrides Function Mark1() As Boolean
        Dim myResult As New clsResult
        Try
            Dim myWorksheet As Excel.Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)
            ' Exactly one rule must cover H4:H33. If that rule is not a data bar, the cast throws
            ' and the catch records False.
            If myWorksheet.Range("H4:H33").FormatConditions.Count = 1 Then
                Dim myDatabar As Excel.Databar = myWorksheet.Range("H4:H33").FormatConditions(1)
                myResult.AddResult(myDatabar.ShowValue)
                myResult.AddResult(myDatabar.BarFillType = Excel.XlDataBarFillType.xlDataBarFillGradient)
                myResult.AddResult(myDatabar.AppliesTo.Columns.Count = 1)
                ' H4 through H33 spans 30 rows, so AppliesTo must match the target range exactly
                ' rather than spill into neighbouring cells.
                myResult.AddResult(myDatabar.AppliesTo.Rows.Count = 30)
                Dim myformatColor As Excel.FormatColor = myDatabar.BarColor
                myResult.AddResult(myformatColor.ColorIndex = CType(38, Excel.XlColorIndex))
                myResult.AddResult(myformatColor.Color = 5920255)
                myResult.AddResult(myformatColor.TintAndShade = 0)
                myResult.AddResult(myDatabar.AppliesTo.Columns.Count = 1)
                myResult.AddResult(myDatabar.AppliesTo.Rows.Count = 30)
            Else
                myResult.AddResult(False)
            End If
            ' The cells just outside the target (above, below and to either side) must carry no
            ' rules, which rejects a format applied to a larger area.
            myResult.AddResult(myWorksheet.Range("H3").FormatConditions.Count = 0)
            myResult.AddResult(myWorksheet.Range("H34").FormatConditions.Count = 0)
            myResult.AddResult(myWorksheet.Range("G4:G33").FormatConditions.Count = 0)
            myResult.AddResult(myWorksheet.Range("I4:I33").FormatConditions.Count = 0)
        Catch ex As Exception
            myResult.AddResult(False)
        End Try
        Return myResult.IsRight
    End Function

    Protected Overrides Function Mark2() As Boolean
        Dim myResult As New clsResult
        Try
            Dim myWindow As Excel.Window = _Excel.App.ActiveWindow
            Dim myWorksheet As Excel.Worksheet
            For Each myWorksheet In _Excel.App.Worksheets
                If myWorksheet.Name = "Sheet1" Then
                    myResult.AddResult(myWorksheet.PageSetup.PaperSize = Excel.XlPaperSize.xlPaperA4)
                    myResult.AddResult(myWorksheet.PageSetup.Orientation = Excel.XlPageOrientation.xlLandscape)
                    myResult.AddResult(CompWindowView(myWindow, myWorksheet, Excel.XlWindowView.xlPageLayoutView))
                Else
                    ' Every sheet other than Sheet1 must keep a non-landscape orientation.
                    myResult.AddResult(Not myWorksheet.PageSetup.Orientation = Excel.XlPageOrientation.xlLandscape)
                End If
            Next
        Catch ex As Exception
            myResult.AddResult(False)
        End Try
        Return myResult.IsRight
    End Function
End Class
