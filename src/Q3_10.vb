' Grades sheet tabs and sheet order in the active workbook, using the sheets named 2010年度 and
' 2011年度. Mark1 compares tab colours. Mark2 requires two blank worksheets placed before both named
' sheets.
Imports Microsoft.Office.Interop

Public Class Q3_10
    Inherits clsExcelQuest

    Protected Overrides Function Mark1() As Boolean
        Dim r As New clsResult
        Try
            Dim tab1 As Excel.Tab = CType(_Excel.App.ActiveWorkbook.Sheets("2010年度"), Excel._Worksheet).Tab
            Dim tab2 As Excel.Tab = CType(_Excel.App.ActiveWorkbook.Sheets("2011年度"), Excel._Worksheet).Tab

            ' The first tab must be coloured through theme accent 1 with ColorIndex 55, while the
            ' second keeps no colour, reported as xlColorIndexNone with ThemeColor 0.
            r.AddResult(tab1.ColorIndex = 55)
            r.AddResult(tab1.ThemeColor = Excel.XlThemeColor.xlThemeColorAccent1)
            r.AddResult(tab2.ColorIndex = Excel.XlColorIndex.xlColorIndexNone)
            r.AddResult(tab2.ThemeColor = 0)
        Catch ex As Exception
            r.AddResult(False)
        End Try
        Return r.IsRight
    End Function

    Protected Overrides Function Mark2() As Boolean
        Dim r As New clsResult
        Try
            With CType(_Excel.App.ActiveWorkbook.Worksheets(1), Excel._Worksheet)
                r.AddResult(.Name <> "2010年度")
                r.AddResult(.Name <> "2011年度")
                ' An empty worksheet reports a UsedRange of the single cell A1, so a count of 1
                ' stands for a sheet with no content.
                r.AddResult(.UsedRange.Count = 1)
            End With

            With CType(_Excel.App.ActiveWorkbook.Worksheets(2), Excel._Worksheet)
                r.AddResult(.Name <> "2010年度")
                r.AddResult(.Name <> "2011年度")
                r.AddResult(.UsedRange.Count = 1)
            End With

            With CType(_Excel.App.ActiveWorkbook.Worksheets("2010年度"), Excel._Worksheet)
                ' Worksheets indices count worksheets only, so the named sheets must sit third and
                ' fourth, after the two blank ones.
                r.AddResult(.Index = 3)
                r.AddResult(.UsedRange.Count > 1)
            End With

            With CType(_Excel.App.ActiveWorkbook.Worksheets("2011年度"), Excel._Worksheet)
                r.AddResult(.Index = 4)
                r.AddResult(.UsedRange.Count > 1)
            End With
        Catch ex As Exception
            r.AddResult(False)
        End Try
        Return r.IsRight
    End Function

End Class
