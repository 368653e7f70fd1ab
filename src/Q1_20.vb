' Marks two tasks on the active workbook: Mark1 checks a data bar on I3:I8 of the first sheet, and
' Mark2 checks the workbook's defined names. Checks go into a clsResult whose IsRight is returned,
' and exceptions record False.
Imports Microsoft.Office.Interop

Public Class Q1_20
    Inherits clsExcelQuest

    Protected Overrides Function Mark1() As Boolean

        Dim result As New clsResult()
        Try
            Dim ws As Excel._Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)
            Dim FDs As Excel.FormatConditions = ws.Range("I3:I8").FormatConditions

            If FDs.Count = 1 Then
                ' The single condition must be a data bar. Any other type fails the cast and lands
                ' in the catch.
                Dim fd As Excel.Databar = DirectCast(FDs(1), Excel.Databar)
                result.AddResult(fd.ShowValue)
                result.AddResult(fd.BarFillType = Excel.XlDataBarFillType.xlDataBarFillGradient)

                ' Both ends of the bar must be fixed numbers, running from 2000000 to 5000000.
                result.AddResult(fd.MinPoint.Type = Excel.XlConditionValueTypes.xlConditionValueNumber)
                result.AddResult(CDbl(fd.MinPoint.Value) = 2000000)
                result.AddResult(fd.MaxPoint.Type = Excel.XlConditionValueTypes.xlConditionValueNumber)
                result.AddResult(CDbl(fd.MaxPoint.Value) = 5000000)

                result.AddResult(fd.AppliesTo.Columns.Count = 1)
                result.AddResult(fd.AppliesTo.Rows.Count = 6)

                ' The bar colour is checked three ways: colour index, colour value and a tint of
                ' zero.
                Dim fc As Excel.FormatColor = DirectCast(fd.BarColor, Excel.FormatColor)
                result.AddResult(fc.ColorIndex = 50)
                result.AddResult(CInt(fc.Color) = &H84C363)
                result.AddResult(CDbl(fc.TintAndShade) = 0)

            Else
                result.AddResult(False)
            End If
        Catch ex As Exception

            '例外があればFalse
            result.AddResult(False)
        End Try

        Return result.IsRight
    End Function

    Protected Overrides Function Mark2() As Boolean

        Dim result As New clsResult()
        Try

            Dim sl As New List(Of String)
            sl.AddRange(New String() {"広島", "大阪", "東京", "福岡", "北海道", "名古屋"})
            Dim C As Excel.Name
            ' Every name must be one of the six, and each is crossed off when seen. An unexpected
            ' name fails at once, and any of the six left over fails the final count. For example,
            ' defining only 東京 and 大阪 leaves four.
            For Each C In _Excel.App.ActiveWorkbook.Names
                If sl.Contains(C.Name) Then
                    sl.Remove(C.Name)
                Else
                    result.AddResult(False)
                    Exit For
                End If
            Next

            result.AddResult(sl.Count = 0)

        Catch ex As Exception
            result.AddResult(False)
        End Try

        Return result.IsRight
    End Function
End Class
