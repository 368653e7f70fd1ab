' Mark1 checks that A1 on the first sheet is merged across six columns of a single row and
' centred, while A2 stays unmerged. Mark2 checks the displayed text and mail hyperlink in F2, and
' that the four cells around F2 have no hyperlink.
Imports Microsoft.Office.Interop
Imports System.Windows.Forms

Public Class Q1_10
    Inherits clsExcelQuest

    Protected Overrides Function Mark1() As Boolean
        Dim objResult As New clsResult

        Try
            Dim ws As Excel._Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)
            ' An unmerged cell's MergeArea is the cell itself, so these counts are 6 and 1 only
            ' for a merge such as A1:F1.
            objResult.AddResult(ws.Range("A1").MergeArea.Columns.Count = 6)
            objResult.AddResult(ws.Range("A1").MergeArea.Rows.Count = 1)
            objResult.AddResult(CInt(ws.Range("A1").HorizontalAlignment) = Excel.XlHAlign.xlHAlignCenter)

            objResult.AddResult(ws.Range("A2").MergeArea.Columns.Count = 1)
        Catch ex As Exception
            objResult.AddResult(False)
        End Try

        Return objResult.IsRight
    End Function

    Protected Overrides Function Mark2() As Boolean
        Dim objResult As New clsResult

        Try
            Dim ws As Excel._Worksheet = _Excel.App.ActiveWorkbook.Worksheets(1)
            objResult.AddResult(CStr(ws.Range("F2").Text) = "担当：田中")
            ' Hyperlinks(1) throws when F2 has no link, which the handler turns into False. The
            ' address must match the expected mailto text exactly, subject part included.
            objResult.AddResult(ws.Range("F2").Hyperlinks(1).Address() = "mailto:tanaka.hanako@mail.example?subject=売上日報")
            objResult.AddResult(ws.Range("F1").Hyperlinks.Count() = 0)
            objResult.AddResult(ws.Range("F3").Hyperlinks.Count() = 0)
            objResult.AddResult(ws.Range("E2").Hyperlinks.Count() = 0)
            objResult.AddResult(ws.Range("G2").Hyperlinks.Count() = 0)
        Catch ex As Exception
            objResult.AddResult(False)
        End Try

        Return objResult.IsRight
    End Function

End Class
