Imports Excel = Microsoft.Office.Interop.Excel

Public Class Q5_04
    Inherits clsExcelQuest

    Protected Overrides Function Mark1() As Boolean
        Dim Result As New clsResult
        Try
            Dim w As Excel._Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)
            Dim Found As Boolean = False
            For Each s As Excel.Shape In w.Shapes
                ' StartsWith also matches later copies such as Straight Arrow Connector 21, and
                ' the first matching shape that passes every check is enough.
                If s.Name.StartsWith("Straight Arrow Connector 2") Then
                    Dim CurResult As New clsResult
                    CurResult.AddResult(s.Line.BeginArrowheadStyle = Microsoft.Office.Core.MsoArrowheadStyle.msoArrowheadOpen)
                    CurResult.AddResult(s.Line.EndArrowheadStyle = Microsoft.Office.Core.MsoArrowheadStyle.msoArrowheadOpen)
                    CurResult.AddResult(s.Line.DashStyle = Microsoft.Office.Core.MsoLineDashStyle.msoLineDash)
                    CurResult.AddResult(s.Line.Weight = 3)
                    ' Both horizontal edges must fall inside I10's width, so the connector has to
                    ' stay within column I.
                    CurResult.AddResult(CSng(w.Range("I10").Left) <= s.Left)
                    CurResult.AddResult(CSng(w.Range("I10").Left) + CSng(w.Range("I10").Width) >= s.Left + s.Width)
                    ' The top edge must land within row 10, and the bottom edge (Top plus Height)
                    ' within row 16.
                    CurResult.AddResult(CSng(w.Range("I10").Top) <= s.Top)
                    CurResult.AddResult(CSng(w.Range("I10").Top) + CSng(w.Range("I10").Height) >= s.Top)
                    CurResult.AddResult(CSng(w.Range("I16").Top) <= s.Top + s.Height)
                    CurResult.AddResult(CSng(w.Range("I16").Top) + CSng(w.Range("I16").Height) >= s.Top + s.Height)
                    If CurResult.IsRight Then
                        Found = True
                        Exit For
                    End If
                End If
            Next
            Result.AddResult(Found)
        Catch ex As Exception
            Result.AddResult(False)
        End Try
        Return Result.IsRight
    End Function


    Protected Overrides Function Mark2() As Boolean
        Dim Result As New clsResult
        Try
            Dim w As Excel._Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)
            Dim EICount As Integer = 0
            For Each s As Excel.Shape In w.Shapes
                If s.Name.StartsWith("涙形") Then
                    Dim CurResult As New clsResult
                    If s.TextFrame2.TextRange.Text = "E" Then
                        ' The bounds are exclusive: 70.5 passes, but exactly 70 or 71 fails, and
                        ' both width and height must be in the band.
                        CurResult.AddResult(s.Width > 70 And s.Width < 71)
                        CurResult.AddResult(s.Height > 70 And s.Height < 71)
                    ElseIf s.TextFrame2.TextRange.Text = "A" Or s.TextFrame2.TextRange.Text = "B" Or _
                           s.TextFrame2.TextRange.Text = "C" Or s.TextFrame2.TextRange.Text = "D" Then
                        ' Shapes A to D must lie outside the band on both axes, so a 70.5 by 60
                        ' shape fails.
                        CurResult.AddResult(Not (s.Width > 70 And s.Width < 71))
                        CurResult.AddResult(Not (s.Height > 70 And s.Height < 71))
                    End If
                    If CurResult.IsRight Then EICount += 1
                End If
            Next
            ' Exactly five passing shapes are required, so a sixth passing copy fails the question
            ' just as a missing one does.
            Result.AddResult(EICount = 5)
        Catch ex As Exception
            Result.AddResult(False)
        End Try
        Return Result.IsRight
    End Function
End Class
