' Marks two tasks on the study workbook: exactly two cell comments on the "売上日報" sheet, and an
' exported "集計.xps" file in the study folder whose size falls in an expected band. AfterClose
' shuts the Office instance down before the base close logic runs. Each mark gathers its
' conditions in a clsResult, and an exception adds False.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Excel
Imports Allevo.Office

Public Class Q1_03
    Inherits clsExcelQuest


    Public Sub New()

    End Sub

    Public Overrides Sub AfterClose()
        _Excel.CloseOffice()
        MyBase.AfterClose()
    End Sub

    Protected Overrides Function Mark1() As Boolean
        Dim rs As New clsResult
        Try
            Dim sheet As Microsoft.Office.Interop.Excel._Worksheet = _Excel.App.ActiveWorkbook.Sheets.Item("売上日報")
            ' The count check rejects extra comments; the two cell checks then require them to be
            ' on B4 and B75.
            If sheet.Comments.Count = 2 Then
                rs.AddResult(IsNothing(sheet.Range("B4").Comment) = False)
                rs.AddResult(IsNothing(sheet.Range("B75").Comment) = False)
            Else
                rs.AddResult(False)
            End If
        Catch ex As Exception
            rs.AddResult(False)
        End Try
        Return rs.IsRight
    End Function
    Protected Overrides Function Mark2() As Boolean
        Dim rs As New clsResult
        Try
            Dim fi As IO.FileInfo = My.Computer.FileSystem.GetFileInfo(System.IO.Path.Combine(StudyCurrentFolderPath, "集計.xps"))
            rs.AddResult(fi.Exists)
            ' The length is read only once the file is known to exist.
            If rs.IsRight Then
                Dim sz As Long = fi.Length
                ' The accepted size band depends on the OS: 32000 to 33000 bytes normally, 29000
                ' to 31000 on Windows XP, both bounds exclusive.
                If clsMosBase.IsWinXP() = False Then
                    rs.AddResult(sz > 32000 And sz < 33000)
                Else
                    rs.AddResult(sz > 29000 And sz < 31000)
                End If
            End If
        Catch ex As Exception
            rs.AddResult(False)
        End Try
        Return rs.IsRight
    End Function

End Class
