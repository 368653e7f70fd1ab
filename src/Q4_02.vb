' Checks how the sheets of the active workbook are arranged. Mark1 wants a blank worksheet
' directly after the first worksheet that holds more than 100 used cells. Mark2 wants the first
' blank worksheet to carry a specific name. A sheet counts as blank when its UsedRange is a single
' cell, which is what Excel reports for an empty sheet. Both methods fail outright when the
' workbook has only one sheet.
Imports Microsoft.Office.Interop

Public Class Q4_02
    Inherits clsExcelQuest
    Protected Overrides Function Mark1() As Boolean
        Dim myResult As New clsResult
        Try
            Dim myIsFound As Boolean = False
            With _Excel.App.ActiveWorkbook
                If .Sheets.Count > 1 Then
                    For Each ws As Excel.Worksheet In .Sheets
                        ' Only the first data-heavy worksheet that has a following sheet is
                        ' judged. The loop exits after checking that neighbour whether or not it
                        ' matches, so later sheets are never considered.
                        If ws.UsedRange.Count > 100 And ws.Type = Excel.XlSheetType.xlWorksheet Then
                            If Not IsNothing(ws.Next) Then
                                If CType(ws.Next, Excel.Worksheet).Type = Excel.XlSheetType.xlWorksheet And CType(ws.Next, Excel.Worksheet).UsedRange.Count = 1 Then
                                    myIsFound = True
                                    Exit For
                                Else
                                    Exit For
                                End If
                            End If
                        End If
                    Next
                Else
                    myResult.AddResult(False)
                End If
            End With

            myResult.AddResult(myIsFound)
        Catch ex As Exception
            myResult.AddResult(False)
        End Try
        Return myResult.IsRight
    End Function

    Protected Overrides Function Mark2() As Boolean
        Dim myResult As New clsResult
        Try
            Dim myIsFound As Boolean = False
            With _Excel.App.ActiveWorkbook
                If .Sheets.Count > 1 Then
                    For Each ws As Excel.Worksheet In .Sheets
                        ' The first single-cell worksheet decides the outcome, whatever its name,
                        ' and the name must match exactly.
                        If ws.UsedRange.Count = 1 And ws.Type = Excel.XlSheetType.xlWorksheet Then
                            If ws.Name = "成分表" Then
                                myIsFound = True
                                Exit For
                            Else
                                Exit For
                            End If
                        End If
                    Next
                Else
                    myResult.AddResult(False)
                End If
            End With

            myResult.AddResult(myIsFound)
        Catch ex As Exception
            myResult.AddResult(False)
        End Try
        Return myResult.IsRight
    End Function
End Class
