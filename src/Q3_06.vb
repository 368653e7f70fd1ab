' Grades the monthly sheets named 10月 and 11月, looked up by name in the active workbook. Mark1
' checks the sheet that follows 10月 and its header. Mark2 checks the dates in E1 of both sheets
' and the header of 11月. A missing sheet throws, and the catch records False.
Imports Microsoft.Office.Interop

Public Class Q3_06
    Inherits clsExcelQuest

    Protected Overrides Function Mark1() As Boolean
        Dim r As New clsResult()
        Try
            With CType(_Excel.App.ActiveWorkbook.Sheets("10月"), Excel._Worksheet)
                Dim objSheet As Excel._Worksheet = .Next
                ' Next is Nothing when 10月 is the last sheet, and that fails the step without
                ' touching objSheet.
                If Not IsNothing(objSheet) Then
                    r.AddResult(objSheet.Range("F3").Text = "優待価格（円）")
                    r.AddResult(.Index <> 0)
                    r.AddResult(objSheet.Index <> 0)
                    r.AddResult(.Index < objSheet.Index)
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
        Dim r As New clsResult()
        Dim objSheet1 As Excel._Worksheet
        Dim objSheet2 As Excel._Worksheet
        Try
            With _Excel.App.ActiveWorkbook
                objSheet1 = CType(.Sheets("10月"), Excel._Worksheet)
                objSheet2 = CType(.Sheets("11月"), Excel._Worksheet)
                r.AddResult(objSheet1.Range("E1").Text = "2010年10月1日現在")
                ' Text must show the long form while Value converts to the plain date string, so
                ' E1 must hold a real date formatted with the suffix, and typing the text
                ' literally fails.
                r.AddResult(CType(objSheet1.Range("E1").Value, String) = "2010/10/01")
                r.AddResult(objSheet2.Range("E1").Text = "2010年11月1日現在")
                r.AddResult(CType(objSheet2.Range("E1").Value, String) = "2010/11/01")

                r.AddResult(objSheet2.Range("F3").Text = "優待価格（円）")
            End With
        Catch ex As Exception
            r.AddResult(False)
        End Try
        Return r.IsRight
    End Function
End Class
