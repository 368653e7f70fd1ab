' Grades sheet order and table formatting in the active workbook. Mark1 walks the Next chain from
' the 日本 sheet and expects 中国 and then アメリカ directly after it. Mark2 repeats the same border and
' fill checks on each of the three named sheets: the A3:L14 table, its header row, and the cells
' A2, A15 and M14 whose adjoining edges trace the table's outline. A missing sheet name or any
' automation error adds a False result.
Imports Microsoft.Office.Interop
Imports System.Drawing
Public Class Q2_13
    Inherits clsExcelQuest

    '該当シートは「日本」シートの後に、「中国」と「アメリカ」のシートが順番に並んでいる
    Protected Overrides Function Mark1() As Boolean
        Dim result As New clsResult()
        Try
            Dim sheet As Excel._Worksheet
            sheet = _Excel.App.ActiveWorkbook.Sheets("日本")
            ' Next returns an Object, so a following chart sheet cannot be held in a _Worksheet
            ' variable and the Catch records a failure; if 日本 is last, sheet is not advanced and
            ' the second test finds Next empty again.
            If Not IsNothing(sheet.Next) Then
                sheet = sheet.Next
                result.AddResult(sheet.Name = "中国")
            Else
                result.AddResult(False)
            End If
            If Not IsNothing(sheet.Next) Then
                sheet = sheet.Next
                result.AddResult(sheet.Name = "アメリカ")
            Else
                result.AddResult(False)
            End If
        Catch ex As Exception
            result.AddResult(False)
        End Try
        Return result.IsRight
    End Function

    '指定したセル範囲の罫線と背景色の色が指定通りになっている

    Protected Overrides Function Mark2() As Boolean
        Dim result As New clsResult()
        Try
            Dim SheetNames() As String = New String() {"日本", "アメリカ", "中国"}


            For Each SheetName In SheetNames
                Dim ws As Excel._Worksheet
                ws = _Excel.App.ActiveWorkbook.Sheets(SheetName)
                ' Inside vertical lines are not checked.
                result.AddResult(ws.Range("A3:L14").Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = Excel.XlLineStyle.xlContinuous)
                result.AddResult(ws.Range("A3:L14").Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Excel.XlLineStyle.xlContinuous)
                result.AddResult(ws.Range("A3:L14").Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous)
                result.AddResult(ws.Range("A3:L14").Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous)
                result.AddResult(ws.Range("A3:L14").Borders(Excel.XlBordersIndex.xlInsideHorizontal).LineStyle = Excel.XlLineStyle.xlContinuous)

                ' The header row must carry the exact color value 9420794; a multi-cell range
                ' reports one Interior.Color only when every cell shares it, so one differently
                ' filled cell fails this.
                result.AddResult(ws.Range("A3:L3").Interior.Color = 9420794)

                ' A2's bottom edge is the table's top edge, so it must
                ' be continuous while its other sides stay blank.
                result.AddResult(ws.Range("A2").Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = Excel.XlLineStyle.xlLineStyleNone)
                result.AddResult(ws.Range("A2").Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Excel.XlLineStyle.xlLineStyleNone)
                result.AddResult(ws.Range("A2").Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlLineStyleNone)
                result.AddResult(ws.Range("A2").Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous)
                result.AddResult(ws.Range("A2").Interior.Color = Excel.XlRgbColor.rgbWhite)

                ' A15's top edge is the table's bottom edge, so that side alone is expected to be
                ' continuous.
                result.AddResult(ws.Range("A15").Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = Excel.XlLineStyle.xlContinuous)
                result.AddResult(ws.Range("A15").Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Excel.XlLineStyle.xlLineStyleNone)
                result.AddResult(ws.Range("A15").Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlLineStyleNone)
                result.AddResult(ws.Range("A15").Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlLineStyleNone)

                ' The body rows must be white, kept apart from the colored header row checked
                ' above.
                result.AddResult(ws.Range("A4:L14").Interior.Color = Excel.XlRgbColor.rgbWhite)

                ' M14 sits right of L14, so its left edge is the table's right edge on the last
                ' row and must be continuous, while its other sides and fill stay plain.
                result.AddResult(ws.Range("M14").Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = Excel.XlLineStyle.xlLineStyleNone)
                result.AddResult(ws.Range("M14").Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Excel.XlLineStyle.xlContinuous)
                result.AddResult(ws.Range("M14").Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlLineStyleNone)
                result.AddResult(ws.Range("M14").Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlLineStyleNone)
                result.AddResult(ws.Range("M14").Borders(Excel.XlBordersIndex.xlInsideHorizontal).LineStyle = Excel.XlLineStyle.xlLineStyleNone)

                result.AddResult(ws.Range("M14").Interior.Color = Excel.XlRgbColor.rgbWhite)
            Next

        Catch ex As Exception
            result.AddResult(False)
        End Try
        Return result.IsRight
    End Function
End Class
