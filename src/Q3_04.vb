' Grades two named cells and a COUNTIFS formula that uses them. Mark1 checks that 希望職種 and 希望形態
' refer to A2 and B2 of Sheet1, and stores its outcome in isMark1Right. Mark2 passes only if that
' stored outcome is true, so Mark1 must run first on the same instance.
Imports Microsoft.Office
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices.Marshal
Imports System.Reflection.Missing
Imports System.Drawing.Color

Public Class Q3_04
Inherits clsExcelQuest
    Dim isMark1Right As Boolean = False

    Protected Overrides Function Mark1() As Boolean
        Dim r As New clsResult

        Try
            ' Names.Item throws when a name does not exist, and the Catch then records a failure.
            r.AddResult(_Excel.App.ActiveWorkbook.Names.Item("希望職種").Value = "=Sheet1!$A$2")
            r.AddResult(_Excel.App.ActiveWorkbook.Names.Item("希望形態").Value = "=Sheet1!$B$2")

        Catch ex As Exception
            r.AddResult(False)
        End Try

        isMark1Right = r.IsRight
        Return r.IsRight
    End Function

    Protected Overrides Function Mark2() As Boolean
        Dim r As New clsResult

        Try
            ' When the names are wrong, the formula is not inspected at all and the step fails.
            If Me.isMark1Right Then
                With DirectCast(_Excel.App.ActiveWorkbook.Sheets(1), _Worksheet)
                    'コメントが存在するセルには式を入力しない問題であることを考慮
                    r.AddResult(CStr(.Range("C2").Formula) = "=COUNTIFS(B5:B21,希望職種,D5:D21,希望形態)" Or
                                CStr(.Range("C2").Formula) = "=COUNTIFS(D5:D21,希望形態,B5:B21,希望職種)")

                    ' The four cells around C2 must not start with a COUNTIFS formula, so the
                    ' formula has to sit in C2 itself.
                    r.AddResult(Not BeginWith(CStr(.Range("C3").Formula), "=COUNTIFS"))
                    r.AddResult(Not BeginWith(CStr(.Range("C1").Formula), "=COUNTIFS"))
                    r.AddResult(Not BeginWith(CStr(.Range("B2").Formula), "=COUNTIFS"))
                    r.AddResult(Not BeginWith(CStr(.Range("D2").Formula), "=COUNTIFS"))

                End With
            Else
                r.AddResult(False)
            End If
        Catch ex As Exception
            r.AddResult(False)
        End Try
        Return r.IsRight

    End Function

End Class
