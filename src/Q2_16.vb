' Grades a workbook-level defined name and a formula that uses it; Mark2 relies on Mark1's outcome
' through isMark1Right, so Mark1 must run first on the same instance.
Imports Microsoft.Office.Interop
Public Class Q2_16
    Inherits clsExcelQuest

    ''' <summary>
    ''' Stays False until Mark1 runs, so Mark2 called alone fails.
    ''' </summary>
    Private isMark1Right As Boolean = False

    '売上管理シートのD4:34場所に「平成21年売上」という名前が指定されている
    Protected Overrides Function Mark1() As Boolean
        Dim result As New clsResult()
        Try
            result.AddResult(_Excel.App.ActiveWorkbook.Names.Item("平成21年売上").NameLocal = "平成21年売上")
            ' Names.Item throws for an unknown name, which lands in the Catch; Value holds the
            ' name's reference formula as text.
            result.AddResult(_Excel.App.ActiveWorkbook.Names.Item("平成21年売上").Value = "=売上管理!$D$4:$D$34")
        Catch ex As Exception
            result.AddResult(False)
        End Try
        isMark1Right = result.IsRight
        Return result.IsRight
    End Function
    'I3セルに参照名「平成21年売上」を含む関数が入力されていること
    Protected Overrides Function Mark2() As Boolean
        Dim result As New clsResult()
        Try
            If isMark1Right Then
                Dim sheet As Excel._Worksheet
                sheet = _Excel.App.ActiveWorkbook.Sheets(1)
                result.AddResult(sheet.Range("I3").Formula = "=COUNT(平成21年売上)")
            Else
                result.AddResult(False)
            End If
        Catch ex As Exception
            result.AddResult(False)
        End Try
        Return result.IsRight
    End Function
End Class
