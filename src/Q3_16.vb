' Grades an Excel exercise on the first sheet of the active workbook, with each mark collecting
' separate checks in a clsResult and returning its IsRight. Mark1 compares the comment at I18
' against the one at I9 and checks I18's value, while Mark2 checks a numbered column.
Imports Microsoft.Office.Interop

Public Class Q3_16
    Inherits clsExcelQuest

    Protected Overrides Function Mark1() As Boolean
        Dim ret As New clsResult 'Mark1

        Try
            Dim sh As Excel._Worksheet
            sh = CType(_Excel.App.ActiveWorkbook.Sheets(1), Excel._Worksheet)
            ' Exactly two comments are required; any other count adds a single failure instead of
            ' comparing the comments.
            If sh.Comments.Count = 2 Then
                Dim cmmOrg As Excel.Range = sh.Range("I9")
                Dim cmmCopy As Excel.Range = sh.Range("I18")
                ret.AddResult((cmmOrg.Comment.Author = cmmCopy.Comment.Author))
                ret.AddResult((cmmOrg.Comment.Visible = cmmCopy.Comment.Visible))
                ret.AddResult((cmmOrg.Comment.Shape.Type = cmmCopy.Comment.Shape.Type))
                ret.AddResult((cmmOrg.Comment.Shape.Fill.BackColor.RGB = cmmCopy.Comment.Shape.Fill.BackColor.RGB))
                ret.AddResult((cmmOrg.Comment.Text = cmmCopy.Comment.Text))
                ret.AddResult(CStr(cmmCopy.Value) = "0.113")

            Else
                ret.AddResult(False)
            End If

        Catch ex As Exception
            ret.AddResult(False)
        End Try
        Return ret.IsRight
    End Function

    Protected Overrides Function Mark2() As Boolean
        Dim ret As New clsResult 'Mark2

        Try
            Dim sh As Excel._Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)
            For i = 4 To 23
                ' Reads the displayed Text rather than the value, so i=4 expects "1001" and i=23
                ' expects "1020".
                ret.AddResult(CStr(CType(sh.Cells(i, 1), Excel.Range).Text) = CStr(1001 + i - 4))
            Next
        Catch ex As Exception
            ret.AddResult(False)
        End Try

        Return ret.IsRight
    End Function
End Class
