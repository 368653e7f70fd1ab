Imports System.Windows.Forms
Imports Excel = Microsoft.Office.Interop.Excel


''' <summary>
''' Each Mark method collects its checks in a clsResult and returns its IsRight. Each failure path
''' adds a False entry rather than letting the exception escape.
''' </summary>
Public Class Q1_23
    Inherits clsExcelQuest

    Protected Overrides Function Mark1() As Boolean
        Dim ret As New clsResult
        Try
            Dim book As Excel.Workbook
            ' The workbook is read from the Excel application when grading runs, so whichever
            ' workbook is active at that moment is the one checked.
            book = _Excel.App.ActiveWorkbook
            ' The name 山辺 must refer to exactly this address, compared as text. Any exception,
            ' including one from an absent name, counts as wrong.
            ret.AddResult(book.Names.Item("山辺").Value = "=売上実績!$C$13:$F$13")
        Catch ex As Exception
            ret.AddResult(False)
        End Try
        Return ret.IsRight
    End Function

    Protected Overrides Function Mark2() As Boolean
        Dim ret As New clsResult
        Try
            Dim book As Excel.Workbook
            Dim ws As Excel.Worksheet
            book = _Excel.App.ActiveWorkbook
            ' Sheets(1) is the first sheet by position, not by name, so reordering the sheets
            ' changes which sheet is graded.
            ws = book.Sheets(1)
            'A列:非表示、BCDEFGJ:表示, HI:非表示
            ret.AddResult(ws.Columns("A").Hidden())
            ret.AddResult(ws.Columns("B").Hidden() = False)
            ret.AddResult(ws.Columns("C").Hidden() = False)
            ret.AddResult(ws.Columns("D").Hidden() = False)
            ret.AddResult(ws.Columns("E").Hidden() = False)
            ret.AddResult(ws.Columns("F").Hidden() = False)
            ret.AddResult(ws.Columns("G").Hidden() = False)
            ret.AddResult(ws.Columns("H").Hidden())
            ret.AddResult(ws.Columns("I").Hidden())
            ret.AddResult(ws.Columns("J").Hidden() = False)
        Catch ex As Exception
            ' Entries already added before the exception stay, and this False is appended after
            ' them.
            ret.AddResult(False)
        End Try
        Return ret.IsRight
    End Function


End Class
