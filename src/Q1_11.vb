' Mark1 checks that the workbook name 一般飲料 refers to the absolute range B19:D19 on 売上表, and that
' K3 on the first sheet sums that name, compared as exact formula text. A missing name makes
' Names.Item throw, which records False.
Imports Microsoft.Office.Interop
Imports System.Windows.Forms

Public Class Q1_11
    Inherits clsExcelQuest

    Protected Overrides Function Mark1() As Boolean
        Dim objResult As New clsResult
        Try
            objResult.AddResult(_Excel.App.ActiveWorkbook.Names.Item("一般飲料").Value = "=売上表!$B$19:$D$19")
            Dim ws As Excel._Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)
            objResult.AddResult(CStr(ws.Range("K3").Formula) = "=SUM(一般飲料)")

        Catch ex As Exception
            objResult.AddResult(False)
        End Try

        Return objResult.IsRight
    End Function

End Class
