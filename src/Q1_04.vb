' Marks two tasks on the active workbook using clsResult, where every added condition must be
' true. Mark1 checks the comparison formulas in D6:D10 of the first sheet, that no IF formula
' spilled into nearby cells, and the alternating cell fills. Mark2 checks paper and centering
' settings on every worksheet, with the "1Q" sheet held to different rules than the rest.
' Exceptions add False.
Imports System.Drawing
Imports Allevo.Office

Public Class Q1_04
    Inherits clsExcelQuest
    Public Sub New()

    End Sub

    Protected Overrides Function Mark1() As Boolean
        Dim rs As New clsResult
        Dim idx As Integer
        Dim sheet As Microsoft.Office.Interop.Excel._Worksheet

        Try
            sheet = _Excel.App.ActiveWorkbook.Sheets.Item(1)
            ' =IF と =でない を見分ける
            idx = 0
            If sheet.Range("D6").Formula = "=IF(C6>=B6,""○"",""×"")" Then
                idx = 1
            ElseIf sheet.Range("D6").Formula = "=IF(B6<=C6,""○"",""×"")" Then
                idx = 2
            End If

            If idx > 0 Then
                ' 使う式と使わない式
                Dim i As Integer
                ' Rows 7 to 10 must use the same form as D6 with the row number substituted; for
                ' idx 1 and i = 8 the expected text is =IF(C8>=B8,"○","×").
                For i = 7 To 10
                    If idx = 1 Then
                        rs.AddResult(sheet.Range("D" & i).Formula = "=IF(C" & i & ">=B" & i & ",""○"",""×"")")
                    Else
                        rs.AddResult(sheet.Range("D" & i).Formula = "=IF(B" & i & "<=C" & i & ",""○"",""×"")")
                    End If
                Next
                ' =IF で始まってはいけない
                rs.AddResult(Not clsOfficeQuest.BeginWith(sheet.Range("D5").Formula, "=IF"))
                rs.AddResult(Not clsOfficeQuest.BeginWith(sheet.Range("D11").Formula, "=IF"))
                rs.AddResult(Not clsOfficeQuest.BeginWith(sheet.Range("C6").Formula, "=IF"))
                rs.AddResult(Not clsOfficeQuest.BeginWith(sheet.Range("E10").Formula, "=IF"))
            Else
                ' A D6 formula in neither accepted form fails the whole mark.
                rs.AddResult(False)
            End If

            ' Colors are compared only when every formula check passed.
            If rs.IsRight Then
                Dim j As Integer
                ' Step 2 visits rows 7 and 9, which must be colored differently from D6; rows 8
                ' and 10 are not checked.
                For j = 7 To 10 Step 2
                    rs.AddResult(CType(sheet.Range("D6").Interior.Color, Integer) <> _
                                 CType(sheet.Range("D" & j).Interior.Color, Integer))
                Next
            End If
        Catch ex As Exception
            rs.AddResult(False)
        End Try
        Return rs.IsRight
    End Function

    Protected Overrides Function Mark2() As Boolean
        Dim rs As New clsResult
        Try
            Dim win As Microsoft.Office.Interop.Excel.Window = _Excel.App.ActiveWindow
            For Each sheet As Microsoft.Office.Interop.Excel._Worksheet In _Excel.App.Worksheets
                ' Sheet "1Q" must be A4, landscape and centered both ways; every other worksheet
                ' must be portrait and not centered, so a setting applied to all sheets fails.
                If sheet.Name = "1Q" Then
                    rs.AddResult(sheet.PageSetup.PaperSize = Microsoft.Office.Interop.Excel.XlPaperSize.xlPaperA4)
                    rs.AddResult(sheet.PageSetup.Orientation = Microsoft.Office.Interop.Excel.XlPageOrientation.xlLandscape)
                    rs.AddResult(sheet.PageSetup.CenterHorizontally = True)
                    rs.AddResult(sheet.PageSetup.CenterVertically = True)
                Else
                    rs.AddResult(sheet.PageSetup.Orientation = Microsoft.Office.Interop.Excel.XlPageOrientation.xlPortrait)
                    rs.AddResult(sheet.PageSetup.CenterHorizontally = False)
                    rs.AddResult(sheet.PageSetup.CenterVertically = False)
                End If
            Next
        Catch ex As Exception
            rs.AddResult(False)
        End Try
        Return rs.IsRight
    End Function

End Class
