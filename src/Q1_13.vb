' Mark1 checks the note on C3 of the first sheet through the inherited CompComment, and Mark2
' checks that the sheet's first horizontal page break sits at A44.
Imports Microsoft.Office.Interop
Imports System.Windows.Forms

Public Class Q1_13
    Inherits clsExcelQuest

    Protected Overrides Function Mark1() As Boolean
        Dim objResult As New clsResult
        Try
            Dim ws As Excel._Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)
            ' A cell without a note gives Nothing for Comment, so calling Text throws and the
            ' check records False.
            objResult.AddResult(CompComment(ws.Range("C3").Comment.Text(), "年代を追加すること"))

        Catch ex As Exception
            objResult.AddResult(False)
        End Try

        Return objResult.IsRight
    End Function

    Protected Overrides Function Mark2() As Boolean
        Dim objResult As New clsResult
        Try
            Dim ws As Excel._Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)
            ' HPageBreaks(1) throws when the sheet has no break. Location is the cell just below
            ' the break, so row 44 means the page ends after row 43.
            objResult.AddResult(ws.HPageBreaks(1).Location().Column() = 1)
            objResult.AddResult(ws.HPageBreaks(1).Location().Row() = 44)
        Catch ex As Exception
            objResult.AddResult(False)
        End Try

        Return objResult.IsRight
    End Function

End Class
