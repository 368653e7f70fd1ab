Imports Microsoft.Office
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices.Marshal
Imports System.Reflection.Missing
Imports System.Drawing.Color


Public Class Q2_25
Inherits clsExcelQuest
    ''' <summary>
    ''' Mark2 adds results only when Mark1 passed.
    ''' </summary>
    Dim isMark1Right As Boolean = False

    ''' <summary>
    ''' Mark1 passes only when the active workbook holds exactly four names and both checked names
    ''' refer to the exact absolute ranges; its result is cached for Mark2, so Mark1 must run first.
    ''' </summary>
    Protected Overrides Function Mark1() As Boolean
        Dim r As New clsResult

        Try
            With _Excel.App.ActiveWorkbook
                ' The workbook must hold exactly four names, two of which are checked here.
                If .Names.Count = 4 Then
                    ' The name's Value is its refers-to text, so the sheet, the dollar signs and
                    ' the row span must all match.
                    r.AddResult(.Names.Item("担当者名").Value = "=売上管理!$C$4:$C$34")
                    r.AddResult(.Names.Item("平成22年売上").Value = "=売上管理!$E$4:$E$34")
                End If
            End With
        Catch ex As Exception
            ' Any exception, such as a name that does not exist, records a failure.
            r.AddResult(False)
        End Try
        isMark1Right = r.IsRight
        Return r.IsRight
    End Function

    Protected Overrides Function Mark2() As Boolean
        Dim r As New clsResult

        Try
            ' When Mark1 failed, no checks are added here.
            If isMark1Right Then
                ' Sheets(1) is the first sheet by position, not looked up by name.
                With DirectCast(_Excel.App.ActiveWorkbook.Sheets(1), _Worksheet)

                    r.AddResult(CStr(.Range("I4").Formula) = "=SUMIF(担当者名,H4,平成22年売上)")
                    ' I3 and J4 must stay empty, so a formula copied beyond the expected cells
                    ' fails.
                    r.AddResult(CStr(.Range("I3").Formula) = "")
                    r.AddResult(CStr(.Range("I5").Formula) = "=SUMIF(担当者名,H5,平成22年売上)")
                    r.AddResult(CStr(.Range("H4").Formula) = "荒木泰明")
                    r.AddResult(CStr(.Range("J4").Formula) = "")

                End With
            End If
        Catch ex As Exception
            r.AddResult(False)
        End Try
        Return r.IsRight
    End Function
End Class
