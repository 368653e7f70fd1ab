' Grades the column sparklines in G4:G11 of the first sheet. The data may come from one group over
' B4:E11 or from eight one-row groups. The vertical axis, horizontal axis and plot order of group
' 1 must then match fixed settings.
Imports Microsoft.Office
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices.Marshal
Imports System.Reflection.Missing
Imports System.Drawing.Color


Public Class Q3_01
Inherits clsExcelQuest

    Protected Overrides Function Mark1() As Boolean
        Dim r As New clsResult
        Try
            With DirectCast(_Excel.App.ActiveWorkbook.Sheets(1), _Worksheet)
                ' Zero groups fails at once through the Else branch, so only ranges with at least
                ' one group reach the source and formatting checks.
                If .Range("G4:G11").SparklineGroups.Count >= 1 Then

                    If .Range("G4:G11").SparklineGroups.Count = 1 Then
                        r.AddResult(.Range("G4:G11").SparklineGroups(1).SourceData = "B4:E11")
                    ' Eight groups means one per row, so row 5 must read from "B5:E5". Any other
                    ' count, such as 3, fails.
                    ElseIf .Range("G4:G11").SparklineGroups.Count = 8 Then
                        For row As Integer = 4 To 11
                            r.AddResult(.Range("G" & row).SparklineGroups(1).SourceData = "B" & row & ":E" & row)
                        Next
                    Else
                        r.AddResult(False)
                    End If

                    ' Formatting is read from group 1 only, so in the eight-group case the groups
                    ' of the other rows are not inspected.
                    With .Range("G4:G11").SparklineGroups(1)
                        r.AddResult(.Type = XlSparkType.xlSparkColumn)
                        r.AddResult(.Axes.Vertical.MinScaleType = XlSparkScale.xlSparkScaleCustom)
                        r.AddResult(CDbl(.Axes.Vertical.CustomMinScaleValue) = 0D)
                        r.AddResult(.Axes.Horizontal.IsDateAxis = False)
                        r.AddResult(.Axes.Horizontal.Axis.Visible = False)
                        r.AddResult(.Axes.Horizontal.RightToLeftPlotOrder = False)

                    End With
                Else
                    r.AddResult(False)
                End If

            End With

        Catch ex As Exception
            r.AddResult(False)
        End Try

        Return r.IsRight
    End Function
End Class
