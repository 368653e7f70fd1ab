' Marks two tasks on the active workbook. Mark1 checks that the listed built-in document
' properties are empty and that no worksheet holds comments. Mark2 checks the yearly total formula
' on the sheet named 年間. Each check goes into a clsResult whose IsRight is returned, and an
' exception records False.
Imports Microsoft.Office.Interop

Public Class Q1_17
    Inherits clsExcelQuest

    Protected Overrides Function Mark1() As Boolean
        Dim result As New clsResult()
        Try
            Dim xlBook As Excel.Workbook = _Excel.App.ActiveWorkbook
            result.AddResult(GetDocumentPropertyValue(xlBook.BuiltinDocumentProperties, "Title") = "")
            result.AddResult(GetDocumentPropertyValue(xlBook.BuiltinDocumentProperties, "Author") = "")
            result.AddResult(GetDocumentPropertyValue(xlBook.BuiltinDocumentProperties, "Last author") = "")
            result.AddResult(GetDocumentPropertyValue(xlBook.BuiltinDocumentProperties, "Category") = "")
            result.AddResult(GetDocumentPropertyValue(xlBook.BuiltinDocumentProperties, "Company") = "")

            ' Every worksheet is checked, so a single comment on any sheet fails the mark.
            For Each wsh As Excel.Worksheet In xlBook.Worksheets
                result.AddResult(wsh.Comments.Count = 0)
            Next

        Catch ex As Exception
            result.AddResult(False)
        End Try

        Return result.IsRight
    End Function

    Protected Overrides Function Mark2() As Boolean

        Dim result As New clsResult()

        Try
            Dim ws As Excel._Worksheet = _Excel.App.ActiveWorkbook.Sheets("年間")
            Dim s As String = CStr(ws.Range("C3").Formula)

            If s = "=SUM('1Q:4Q'!G7)" Then
                result.AddResult(True)
            Else
                ' This is the fallback for a plain sum. After the leading "=", each "+"-separated
                ' term is trimmed and must be one of the four quarter references, and it is
                ' removed once matched. For example, "='1Q'!G7 + '2Q'!G7+'3Q'!G7+'4Q'!G7" empties
                ' the list and passes, while a repeated term is no longer in the list and fails.
                Dim L As New List(Of String)
                L.AddRange(New String() {"'1Q'!G7", "'2Q'!G7", "'3Q'!G7", "'4Q'!G7"})

                If s.IndexOf("=") = 0 Then
                    For Each Item As String In s.Substring(1).Split("+"c)
                        Dim item2 As String = Item.Trim()
                        If L.Contains(item2) Then
                            L.Remove(item2)
                        Else
                            '入っていないものがあればすぐにNG
                            result.AddResult(False)
                            Exit For
                        End If
                    Next
                    '残ったものが無い事
                    result.AddResult(L.Count = 0)
                Else
                    result.AddResult(False)
                End If
            End If

            ' The neighbouring cells must stay empty and B3 must show the label, so the answer
            ' must be in C3 alone.
            result.AddResult(CStr(ws.Range("C2").Formula) = "")
            result.AddResult(CStr(ws.Range("C4").Formula) = "")
            result.AddResult(CStr(ws.Range("B3").Text) = "年間売上")
            result.AddResult(CStr(ws.Range("D3").Formula) = "")
        Catch ex As Exception
            result.AddResult(False)
        End Try

        Return result.IsRight
    End Function
End Class
