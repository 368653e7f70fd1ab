' Grades a user-defined cell style and where it is used on the first sheet of the active workbook.
' Mark1 reads the style 表見出し and compares its number format, centring, font, borders, fill,
' protection and Include flags with fixed values, storing the outcome in isMark1Right. Mark2
' grades placement only when that flag is set, so Mark1 must run first on the same instance.
Imports System.Windows.Forms
Imports System.Drawing
Imports Excel = Microsoft.Office.Interop.Excel

Public Class Q2_02
    Inherits clsExcelQuest

    ''' <summary>
    ''' Assigned at the end of Mark1 whether it passed or threw. It starts as False, so Mark2 fails
    ''' if Mark1 has not yet run on this instance.
    ''' </summary>
    Private isMark1Right As Boolean

    Protected Overrides Function Mark1() As Boolean
        Dim ret As New clsResult
        Try
            Dim book As Excel.Workbook
            Dim style As Excel.Style
            book = _Excel.App.ActiveWorkbook
            style = book.Styles("表見出し")
            ' A Nothing style fails through the Else branch, and a lookup that throws fails
            ' through the Catch, so both paths record False.
            If IsNothing(style) = False Then
                ' G/標準 is the name of the General number format in Japanese Excel, so this
                ' comparison expects that locale.
                ret.AddResult(style.NumberFormat = "G/標準")
                ret.AddResult(style.HorizontalAlignment = Excel.Constants.xlCenter)
                ret.AddResult(style.VerticalAlignment = Excel.Constants.xlCenter)
                ret.AddResult(CStr(style.Font.Name) = "ＭＳ Ｐ明朝")
                ret.AddResult(CDbl(style.Font.Size) = 11)
                ret.AddResult(style.Font.Bold)
                ' All four edges must report no line style, together with a thin weight and
                ' colour 0. All of these are compared exactly as given.
                ret.AddResult(CInt(style.Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle) = Excel.XlLineStyle.xlLineStyleNone)
                ret.AddResult(CInt(style.Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle) = Excel.XlLineStyle.xlLineStyleNone)
                ret.AddResult(CInt(style.Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle) = Excel.XlLineStyle.xlLineStyleNone)
                ret.AddResult(CInt(style.Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle) = Excel.XlLineStyle.xlLineStyleNone)
                ret.AddResult(CInt(style.Borders(Excel.XlBordersIndex.xlEdgeTop).Weight) = Excel.XlBorderWeight.xlThin)
                ret.AddResult(CInt(style.Borders(Excel.XlBordersIndex.xlEdgeBottom).Weight) = Excel.XlBorderWeight.xlThin)
                ret.AddResult(CInt(style.Borders(Excel.XlBordersIndex.xlEdgeLeft).Weight) = Excel.XlBorderWeight.xlThin)
                ret.AddResult(CInt(style.Borders(Excel.XlBordersIndex.xlEdgeRight).Weight) = Excel.XlBorderWeight.xlThin)
                ret.AddResult(CInt(style.Borders(Excel.XlBordersIndex.xlEdgeTop).Color) = 0)
                ret.AddResult(CInt(style.Borders(Excel.XlBordersIndex.xlEdgeBottom).Color) = 0)
                ret.AddResult(CInt(style.Borders(Excel.XlBordersIndex.xlEdgeLeft).Color) = 0)
                ret.AddResult(CInt(style.Borders(Excel.XlBordersIndex.xlEdgeRight).Color) = 0)

                ' The fill is compared as the exact integer Excel returns, so any other colour
                ' value fails.
                ret.AddResult(CInt(style.Interior.Color) = 13608598)
                ret.AddResult(style.Locked)
                ' All six Include flags must be True, so the style must carry every category of
                ' formatting when it is applied.
                ret.AddResult(style.IncludeAlignment)
                ret.AddResult(style.IncludeBorder)
                ret.AddResult(style.IncludeFont)
                ret.AddResult(style.IncludeNumber)
                ret.AddResult(style.IncludePatterns)
                ret.AddResult(style.IncludeProtection)
            Else
                ret.AddResult(False)
            End If
        Catch ex As Exception
            ret.AddResult(False)
        End Try
        isMark1Right = ret.IsRight
        Return ret.IsRight
    End Function

    Protected Overrides Function Mark2() As Boolean
        Dim ret As New clsResult
        Try
            ' Without a passing Mark1 the style itself is wrong or missing, so placement is not
            ' graded and Mark2 records a failure.
            If isMark1Right Then
                Dim style_name As String
                style_name = "表見出し"
                Dim ws As Excel.Worksheet
                ws = _Excel.App.ActiveWorkbook.Sheets(1)

                ' The style must appear on B13:E13 and D20:D22. F13, B12, B14, C20, E20, D19 and
                ' D23 sit just outside those ranges and must not carry it, so applying the style
                ' too widely fails.
                ret.AddResult((CType(ws.Range("B13:E13").Style, Excel.Style)).Name = style_name)
                ret.AddResult((CType(ws.Range("D20:D22").Style, Excel.Style)).Name = style_name)
                ret.AddResult((CType(ws.Range("F13").Style, Excel.Style)).Name <> style_name)
                ret.AddResult((CType(ws.Range("B12").Style, Excel.Style)).Name <> style_name)
                ret.AddResult((CType(ws.Range("B14").Style, Excel.Style)).Name <> style_name)
                ret.AddResult((CType(ws.Range("C20").Style, Excel.Style)).Name <> style_name)
                ret.AddResult((CType(ws.Range("E20").Style, Excel.Style)).Name <> style_name)
                ret.AddResult((CType(ws.Range("D19").Style, Excel.Style)).Name <> style_name)
                ret.AddResult((CType(ws.Range("D23").Style, Excel.Style)).Name <> style_name)
            Else
                ret.AddResult(False)
            End If
        Catch ex As Exception
            ret.AddResult(False)
        End Try
        Return ret.IsRight
    End Function
End Class
