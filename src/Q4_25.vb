' Marks a formula-copying task on the first sheet of the active workbook. The formula in B5 is
' matched against eight accepted spellings of one growth calculation. The matched spelling then
' becomes the template that every cell of B5:E9 must follow, with its own row and column
' substituted. Cells around the grid must hold plain values, and any exception while reading the
' sheet records a failing check.
Imports Excel = Microsoft.Office.Interop.Excel

Public Class Q4_25
    Inherits clsExcelQuest

    Protected Overrides Function Mark1() As Boolean
        Dim Result As New clsResult
        Try
            Dim w As Excel._Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)
            ' Zero means B5 matched none of the accepted spellings; 1 to 8 pick the template that
            ' the grid loop rebuilds.
            Dim FType As Integer = 0
            ' The comparison is exact text, so extra spaces, or A5 written where $A5 is expected,
            ' leave FType at zero.
            If CStr(w.Range("B5").Formula) = "=$A5*(1+B$4)" Then
                FType = 1
            ElseIf CStr(w.Range("B5").Formula) = "=(1+B$4)*$A5" Then
                FType = 2
            ElseIf CStr(w.Range("B5").Formula) = "=$A5*(B$4+1)" Then
                FType = 3
            ElseIf CStr(w.Range("B5").Formula) = "=(B$4+1)*$A5" Then
                FType = 4
            ElseIf CStr(w.Range("B5").Formula) = "=$A5+$A5*B$4" Then
                FType = 5
            ElseIf CStr(w.Range("B5").Formula) = "=$A5+B$4*$A5" Then
                FType = 6
            ElseIf CStr(w.Range("B5").Formula) = "=$A5*B$4+$A5" Then
                FType = 7
            ElseIf CStr(w.Range("B5").Formula) = "=B$4*$A5+$A5" Then
                FType = 8
            End If
            If FType > 0 Then
                ' Rows 5 to 9 and columns 2 to 5 cover B5:E9, twenty cells that each add one
                ' check; B5 itself is checked again here.
                For R As Integer = 5 To 9
                    For C As Integer = 2 To 5
                        Select Case FType
                            Case 1
                                ' Each expected formula uses column 1 of the cell's own row and
                                ' row 4 of the cell's own column. For C6 under form 1 that pairs
                                ' A6 with C4, so mixing spellings across the grid fails even when
                                ' each spelling is valid alone.
                                Result.AddResult(CStr(w.Range(GetRangeString(C, R)).Formula) = "=" & GetRangeString(1, R, True, False) & "*(1+" & GetRangeString(C, 4, False, True) & ")")
                            Case 2
                                Result.AddResult(CStr(w.Range(GetRangeString(C, R)).Formula) = "=(1+" & GetRangeString(C, 4, False, True) & ")*" & GetRangeString(1, R, True, False))
                            Case 3
                                Result.AddResult(CStr(w.Range(GetRangeString(C, R)).Formula) = "=" & GetRangeString(1, R, True, False) & "*(" & GetRangeString(C, 4, False, True) & "+1)")
                            Case 4
                                Result.AddResult(CStr(w.Range(GetRangeString(C, R)).Formula) = "=(" & GetRangeString(C, 4, False, True) & "+1)*" & GetRangeString(1, R, True, False))
                            Case 5
                                Result.AddResult(CStr(w.Range(GetRangeString(C, R)).Formula) = "=" & GetRangeString(1, R, True, False) & "+" & GetRangeString(1, R, True, False) & "*" & GetRangeString(C, 4, False, True))
                            Case 6
                                Result.AddResult(CStr(w.Range(GetRangeString(C, R)).Formula) = "=" & GetRangeString(1, R, True, False) & "+" & GetRangeString(C, 4, False, True) & "*" & GetRangeString(1, R, True, False))
                            Case 7
                                Result.AddResult(CStr(w.Range(GetRangeString(C, R)).Formula) = "=" & GetRangeString(1, R, True, False) & "*" & GetRangeString(C, 4, False, True) & "+" & GetRangeString(1, R, True, False))
                            Case 8
                                Result.AddResult(CStr(w.Range(GetRangeString(C, R)).Formula) = "=" & GetRangeString(C, 4, False, True) & "*" & GetRangeString(1, R, True, False) & "+" & GetRangeString(1, R, True, False))
                        End Select
                    Next
                Next
                ' B4 and A5 are inputs the grid refers to, and B10 and E10 sit just below it; none
                ' of them may start with an equals sign.
                Result.AddResult(Not clsOfficeQuest.BeginWith(w.Range("B4").Formula, "="))
                Result.AddResult(Not clsOfficeQuest.BeginWith(w.Range("B10").Formula, "="))
                Result.AddResult(Not clsOfficeQuest.BeginWith(w.Range("A5").Formula, "="))
                Result.AddResult(Not clsOfficeQuest.BeginWith(w.Range("E10").Formula, "="))
            Else
                ' An unrecognised B5 fails the question without the rest of the grid being
                ' examined.
                Result.AddResult(False)
            End If
        Catch ex As Exception
            Result.AddResult(False)
        End Try
        Return Result.IsRight
    End Function

End Class
