' Grades page-setup steps on the first sheet of the open workbook. Mark1 requires all four margins
' to fall inside a narrow window, and Mark2 requires a one-page fit, one of two paper sizes,
' landscape and no zoom. A CustomMargin object is escaped before the base BeforeOpen and restored
' before the base AfterClose, so the two overrides work as a pair.
Imports Microsoft.Office.Interop

Public Class Q5_22
    Inherits clsExcelQuest


    ''' <summary>
    ''' Shared by BeforeOpen and AfterClose: Escape(True) is called before opening and Restore after
    ''' closing.
    ''' </summary>
    Private _TmpCustomMargin As New clsExcelQuest.CustomMargin
    Public Overrides Sub BeforeOpen()
        _TmpCustomMargin.Escape(True)
        MyBase.BeforeOpen()
    End Sub
    Public Overrides Sub AfterClose()
        _TmpCustomMargin.Restore()
        MyBase.AfterClose()
    End Sub
    Protected Overrides Function Mark1() As Boolean
        Dim clsResult As New clsResult
        Try
            Dim ws As Excel._Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)

            ' Each margin must lie strictly between 28.34 and 28.35 points, so 28.345 passes while
            ' 28.34 itself fails.
            clsResult.AddResult(ws.PageSetup.TopMargin > 28.34)
            clsResult.AddResult(ws.PageSetup.TopMargin < 28.35)
            clsResult.AddResult(ws.PageSetup.LeftMargin > 28.34)
            clsResult.AddResult(ws.PageSetup.LeftMargin < 28.35)
            clsResult.AddResult(ws.PageSetup.RightMargin > 28.34)
            clsResult.AddResult(ws.PageSetup.RightMargin < 28.35)
            clsResult.AddResult(ws.PageSetup.BottomMargin > 28.34)
            clsResult.AddResult(ws.PageSetup.BottomMargin < 28.35)

        Catch ex As Exception
            clsResult.AddResult(False)
        End Try

        Return clsResult.IsRight
    End Function

    Protected Overrides Function Mark2() As Boolean
        Dim clsResult As New clsResult
        Try
            Dim ws As Excel._Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)

            clsResult.AddResult(CInt(ws.PageSetup.FitToPagesWide) = 1)
            clsResult.AddResult(CInt(ws.PageSetup.FitToPagesTall) = 1)

            ' Either paper size code 127 or xlPaperB5 is accepted.
            clsResult.AddResult(ws.PageSetup.PaperSize = CType(127, Excel.XlPaperSize) Or ws.PageSetup.PaperSize = Excel.XlPaperSize.xlPaperB5)

            clsResult.AddResult(ws.PageSetup.Orientation = Excel.XlPageOrientation.xlLandscape)
            ' Zoom must convert to False, which only a zero or False value does.
            clsResult.AddResult(Not CBool(ws.PageSetup.Zoom))

        Catch ex As Exception
            clsResult.AddResult(False)
        End Try

        Return clsResult.IsRight
    End Function
End Class
