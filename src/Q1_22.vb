' Grades two tasks. Mark1 checks that 1-22.csv exists in the study folder with a size strictly
' between 16000 and 17000 bytes. Mark2 requires the 商品一覧 sheet of the active workbook to hold
' exactly one comment, on C19, whose text matches 目玉商品. AfterClose shuts the Office application
' before running the base class's close handling.
Imports System.Windows.Forms
Imports System.IO
Imports Excel = Microsoft.Office.Interop.Excel

Public Class Q1_22
    Inherits clsExcelQuest

    Public Overrides Sub AfterClose()
        ' アプリケーションを閉じる
        _Excel.CloseOffice()
        MyBase.AfterClose()

    End Sub

    Protected Overrides Function Mark1() As Boolean
        Dim ret As New clsResult
        Try
            Dim afile As System.IO.FileInfo

            afile = My.Computer.FileSystem.GetFileInfo(IO.Path.Combine(Me.StudyCurrentFolderPath, "1-22.csv"))

            ret.AddResult(afile.Exists)
            ' The size is read only when the existence result passed, because FileInfo.Length
            ' throws for a missing file.
            If ret.IsRight Then
                Dim len As Long = afile.Length
                ret.AddResult(len > 16000 And len < 17000)
            End If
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
            ws = book.Sheets("商品一覧")
            If ws.Comments.Count = 1 Then
                ret.AddResult(clsExcelQuest.CompComment(ws.Range("C19").Comment.Text, "目玉商品"))
            Else
                ret.AddResult(False)
            End If
        Catch ex As Exception
            ret.AddResult(False)
        End Try
        Return ret.IsRight
    End Function
End Class
