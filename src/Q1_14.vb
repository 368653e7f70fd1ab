' Mark1 checks the growth-rate formulas and labels on the 年間 sheet. Mark2 checks the tab colour of
' that sheet and of the four sheets 1Q to 4Q. Both compare against fixed values, and any
' exception, such as a missing sheet, records False.
Imports Microsoft.Office.Interop
Imports System.Windows.Forms

Public Class Q1_14
    Inherits clsExcelQuest

    Protected Overrides Function Mark1() As Boolean
        Dim objResult As New clsResult
        Try
            Dim ws As Excel._Worksheet = _Excel.App.ActiveWorkbook.Sheets("年間")
            ' Formulas are compared as exact text, so an equivalent formula with different
            ' spacing, parentheses or references does not match.
            objResult.AddResult(CStr(ws.Range("B13").Formula) = "=('2Q'!G7-'1Q'!G7)/'1Q'!G7")
            objResult.AddResult(CStr(ws.Range("B12").Text) = "増加率")
            objResult.AddResult(CStr(ws.Range("B14").Formula) = "='3Q'!G7-'2Q'!G7/'2Q'!G7")

            objResult.AddResult(CStr(ws.Range("A13").Text) = "1Q - 2Q")
            ' C13 must display nothing, so a value or formula entered one column too far to the
            ' right fails.
            objResult.AddResult(CStr(ws.Range("C13").Text) = "")
        Catch ex As Exception
            objResult.AddResult(False)
        End Try

        Return objResult.IsRight
    End Function

    Protected Overrides Function Mark2() As Boolean
        Dim objResult As New clsResult
        Try
            ' MSDN: 状態に応じた設定内容は下記を参照してください
            ' http://msdn.microsoft.com/ja-jp/library/microsoft.office.interop.excel.worksheet.tab(v=office.14).aspx
            Dim tb As Excel.Tab

            ' 年間 must have no tab colour, which means ColorIndex none and ThemeColor 0.
            tb = CType(_Excel.App.ActiveWorkbook.Sheets("年間"), Excel._Worksheet).Tab
            objResult.AddResult(CInt(tb.ColorIndex) = Excel.XlColorIndex.xlColorIndexNone)
            objResult.AddResult(tb.ThemeColor() = 0)

            tb = CType(_Excel.App.ActiveWorkbook.Sheets("1Q"), Excel._Worksheet).Tab
            ' Each quarter sheet is checked on both ColorIndex and ThemeColor, so both properties
            ' must hold the listed pair.
            objResult.AddResult(tb.ColorIndex = 3)
            objResult.AddResult(tb.ThemeColor = Excel.XlThemeColor.xlThemeColorAccent2)

            tb = CType(_Excel.App.ActiveWorkbook.Sheets("2Q"), Excel._Worksheet).Tab
            objResult.AddResult(tb.ColorIndex = 50)
            objResult.AddResult(tb.ThemeColor = Excel.XlThemeColor.xlThemeColorAccent3)

            tb = CType(_Excel.App.ActiveWorkbook.Sheets("3Q"), Excel._Worksheet).Tab
            objResult.AddResult(tb.ColorIndex = 29)
            objResult.AddResult(tb.ThemeColor = Excel.XlThemeColor.xlThemeColorAccent4)

            tb = CType(_Excel.App.ActiveWorkbook.Sheets("4Q"), Excel._Worksheet).Tab
            objResult.AddResult(tb.ColorIndex = 42)
            objResult.AddResult(tb.ThemeColor = Excel.XlThemeColor.xlThemeColorAccent5)
        Catch ex As Exception
            objResult.AddResult(False)
        End Try

        Return objResult.IsRight
    End Function
End Class
