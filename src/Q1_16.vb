' Marks two tasks on the active Excel workbook through COM interop: Mark1 checks how the active
' window is split, and Mark2 checks the text and formatting of a diagonal run of cells on the
' first sheet. Each method adds every check to a clsResult and returns its IsRight. An exception
' adds False and skips the rest of that method's checks.
Imports Microsoft.Office.Interop

Public Class Q1_16
    Inherits clsExcelQuest
    Protected Overrides Function Mark1() As Boolean

        Dim result As New clsResult()

        Try
            Dim win As Excel.Window = _Excel.App.ActiveWindow

            ' Only a row split is accepted: there must be no column split, no frozen panes and
            ' exactly two panes.
            result.AddResult(win.SplitColumn = 0)
            result.AddResult(Not win.FreezePanes)
            If win.Panes.Count = 2 Then
                ' The expected split row follows the top pane's scroll position: a ScrollRow below
                ' 24 needs 12, 24 to 31 needs 13, and 32 or more needs 14. So a ScrollRow of 25
                ' requires SplitRow 13.
                If win.Panes(1).ScrollRow < 24 Then
                    result.AddResult(win.SplitRow = 12)
                ElseIf win.Panes(1).ScrollRow < 32 Then
                    result.AddResult(win.SplitRow = 13)
                Else
                    result.AddResult(win.SplitRow = 14)
                End If
            Else
                result.AddResult(False)
            End If
        Catch ex As Exception
            result.AddResult(False)
        End Try

        Return result.IsRight
    End Function

    Protected Overrides Function Mark2() As Boolean

        Dim result As New clsResult()
        Try
            Dim ws As Excel._Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)

            Dim values = New String() _
                {"担当者", "205000", "256021", "241200", "672152", _
                 "担当者", "385021", "325021", "346210", "879220", _
                 "担当者", "342102", "232150", "413405", "875531", _
                 "担当者", "132520", "135256", "324150", "1248366", _
                 "担当者", "624510", "326503", "295487", "1315310", _
                 "担当者", "235200", "369210", "235200", "636100"}

            ' Item i is at row i + 2 and column (i Mod 5) + 2, so the 30 values run B2, C3, D4,
            ' E5, F6, then restart at B7, and end at F31.
            Dim max As Integer = values.Length - 1
            For i = 0 To max

                ' Values are compared as text, so a number must convert through CStr to exactly
                ' the listed digits.
                result.AddResult(CStr(DirectCast(ws.Cells(i + 2, i Mod 5 + 2), Excel.Range).Value) = values(i))

                ' Column B takes the heading style. C and E share one fill, D and F share another,
                ' and of these four only F is bold.
                Select Case (i Mod 5)
                    Case 0
                        Dim c As Excel.Range = ws.Cells(i + 2, i Mod 5 + 2)
                        result.AddResult(CInt(c.Interior.Color) = &H294549)
                        result.AddResult(CInt(c.Font.Color) = &HFFFFFF)
                        result.AddResult(CBool(c.Font.Bold))
                    Case 1
                        Dim c As Excel.Range = ws.Cells(i + 2, i Mod 5 + 2)
                        result.AddResult(CInt(c.Interior.Color) = &HD9D9D9)
                        result.AddResult(CInt(c.Font.Color) = 0)
                        result.AddResult(Not CBool(c.Font.Bold))
                    Case 2
                        Dim c As Excel.Range = ws.Cells(i + 2, i Mod 5 + 2)
                        result.AddResult(CInt(c.Interior.Color) = &HFFFFFF)
                        result.AddResult(CInt(c.Font.Color) = 0)
                        result.AddResult(Not CBool(c.Font.Bold))
                    Case 3
                        Dim c As Excel.Range = ws.Cells(i + 2, i Mod 5 + 2)
                        result.AddResult(CInt(c.Interior.Color) = &HD9D9D9)
                        result.AddResult(CInt(c.Font.Color) = 0)
                        result.AddResult(Not CBool(c.Font.Bold))
                    Case 4
                        Dim c As Excel.Range = ws.Cells(i + 2, i Mod 5 + 2)
                        result.AddResult(CInt(c.Interior.Color) = &HFFFFFF)
                        result.AddResult(CInt(c.Font.Color) = 0)
                        result.AddResult(CBool(c.Font.Bold))
                End Select
            Next

            ' Columns A and G on rows 2 to 31 must keep the fill &HFFFFFF, so formatting must not
            ' spill outside columns B to F.
            For i = 0 To max
                result.AddResult(CInt(CType(ws.Cells(i + 2, 1), Excel.Range).Interior.Color) = &HFFFFFF)
                result.AddResult(CInt(CType(ws.Cells(i + 2, 7), Excel.Range).Interior.Color) = &HFFFFFF)
            Next
        Catch ex As Exception
            result.AddResult(False)
        End Try

        Return result.IsRight
    End Function
End Class
