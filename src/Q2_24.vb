' Grades two steps of an Excel exercise. Mark1 requires sheet 日本 to hold exactly one comment, on
' B8, whose text matches the expected phrase through CompComment. Mark2 requires 調査結果.pdf in the
' study folder, with a byte size inside a window that depends on the OS. Both steps collect their
' checks in a clsResult and return its IsRight, and any exception becomes a failed check.
Imports Microsoft.Office
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices.Marshal
Imports System.Reflection.Missing
Imports System.Drawing.Color


Public Class Q2_24
Inherits clsExcelQuest

    Protected Overrides Function Mark1() As Boolean
        Dim r As New clsResult

        Try
            With DirectCast(_Excel.App.ActiveWorkbook.Sheets("日本"), _Worksheet)
                If .Comments.Count = 1 Then
                    ' If B8 has no comment, .Comment is Nothing and reading Text throws, which the
                    ' Catch turns into a failure.
                    r.AddResult(CompComment(.Range("B8").Comment.Text, "睡眠時間が一番短い"))
                Else
                    r.AddResult(False)
                End If
            End With

        Catch ex As Exception
            r.AddResult(False)
        End Try

        Return r.IsRight
    End Function

    Protected Overrides Function Mark2() As Boolean
        Dim r As New clsResult

        Try
            'PDFファイルの存在チェック
            Dim pdfFile As IO.FileInfo = My.Computer.FileSystem.GetFileInfo(IO.Path.Combine(StudyCurrentFolderPath, "調査結果.pdf"))
            r.AddResult(pdfFile.Exists)

            ' The size is read only when the file exists, since IsRight reflects the existence
            ' check added just before.
            If r.IsRight Then
                Dim len As Long = pdfFile.Length
                If Not clsMosBase.IsWinXP Then
                    ' Bounds are inclusive: a file of 77,500 bytes passes here but would fail the
                    ' Windows XP window below.
                    r.AddResult(len >= 76000L And len <= 79000L)

                Else
                    r.AddResult(len >= 72000L And len <= 75000L)

                End If
            End If
        Catch ex As Exception
            r.AddResult(False)
        End Try

        Return r.IsRight

    End Function


End Class
