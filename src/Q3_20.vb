' Grades whether filtering was cleared and where the workbook was saved, and closes Office after
' the exercise.
Imports System.IO
Imports Microsoft.Office.Interop

Public Class Q3_20
    Inherits clsExcelQuest
    Public Overrides Sub AfterClose()
        _Excel.CloseOffice()
        MyBase.AfterClose()
    End Sub
    Protected Overrides Function Mark1() As Boolean
        Dim ret As New clsResult 'Mark1

        Try
            Dim sh As Excel._Worksheet
            sh = CType(_Excel.App.ActiveWorkbook.Sheets(1), Excel._Worksheet)

            ' FilterMode and AutoFilterMode must both be off, so clearing only the filter criteria
            ' while the dropdowns remain still fails.
            ret.AddResult(Not sh.FilterMode)
            ret.AddResult(Not sh.AutoFilterMode)

        Catch ex As Exception
            ret.AddResult(False)
        End Try
        Return ret.IsRight
    End Function

    Protected Overrides Function Mark2() As Boolean
        Dim ret As New clsResult 'Mark2
        Try
            ' Both paths are lowercased so letter case does not matter, but the file must sit
            ' directly in StudyCurrentFolderPath.
            ret.AddResult(_Excel.App.ActiveWorkbook.FullName.ToLower = Path.Combine(Me.StudyCurrentFolderPath, "求人情報.xls").ToLower)
        Catch ex As Exception
            ret.AddResult(False)
        End Try
        Return ret.IsRight
    End Function
End Class
