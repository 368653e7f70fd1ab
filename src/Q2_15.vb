' Grades the 調査結果 and 入れ替え sheets: Mark1 checks the unit caption in L1 and that L2 is blank with
' default alignment, while Mark2 checks that 入れ替え holds a transposed copy of the source table plus
' fixed corner labels and fill colors. Comparisons use each cell's displayed Text, so number
' formatting matters.
Imports Microsoft.Office.Interop
Imports System.Drawing
Public Class Q2_15
    Inherits clsExcelQuest

    '単位列（L1）の内容が「単位：時間」になっていて、中央揃えになっている
    '結合セル（L2)は単位列（L2）と同じ設定になっている
    Protected Overrides Function Mark1() As Boolean
        Dim result As New clsResult()
        Try
            Dim sheet As Excel._Worksheet
            sheet = _Excel.App.ActiveWorkbook.Sheets("調査結果")
            result.AddResult(sheet.Range("L1").Text = "単位：時間")
            result.AddResult(sheet.Range("L1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter)
            result.AddResult(sheet.Range("L2").Text = "")
            result.AddResult(sheet.Range("L2").HorizontalAlignment = Excel.XlHAlign.xlHAlignGeneral)
        Catch ex As Exception
            result.AddResult(False)
        End Try
        Return result.IsRight
    End Function

    'B2～N13セルの内容が入れ替わっている
    '見出しの色が指示通り
    Protected Overrides Function Mark2() As Boolean
        Dim result As New clsResult()
        Try
            Dim originalSheet As Excel._Worksheet
            Dim exchangeSheet As Excel._Worksheet

            originalSheet = _Excel.App.ActiveWorkbook.Sheets("調査結果")
            exchangeSheet = _Excel.App.ActiveWorkbook.Sheets("入れ替え")


            For yCnt = 0 To 12
                For xCnt = 0 To 18
                    Dim originalCell As Excel.Range
                    Dim exchangeCell As Excel.Range

                    ' Source row xCnt+3, column yCnt+1 maps to target row yCnt+1, column xCnt+1;
                    ' for yCnt=2, xCnt=4 this compares C7 on 調査結果 with E3 on 入れ替え, 247 pairs in
                    ' all.
                    originalCell = originalSheet.Cells(xCnt + 3, yCnt + 1)
                    exchangeCell = exchangeSheet.Cells(yCnt + 1, xCnt + 1)
                    result.AddResult(originalCell.Text = exchangeCell.Text)
                Next
            Next


            result.AddResult(exchangeSheet.Range("A1").Text.Trim = "年齢")
            result.AddResult(exchangeSheet.Range("A12").Text.Trim = "その他")
            result.AddResult(exchangeSheet.Range("R1").Text.Trim = "平均")
            result.AddResult(exchangeSheet.Range("R12").Text.Trim = "2.80")

            ' Interior.Color packs red + green×256 + blue×65536, so this is RGB(166,142,218) =
            ' 14323366; the next row expects RGB(217,217,217) and the last evaluates to 0.
            result.AddResult(exchangeSheet.Range("A1:A12").Interior.Color = (166 + (142 * 256) + (218 * 65536)))
            result.AddResult(exchangeSheet.Range("R1:R12").Interior.Color = (217 + (217 * 256) + (217 * 65536)))
            result.AddResult(exchangeSheet.Range("B1:Q12").Interior.Color = (0 + (0 * 256) + (0 * 65536)))
        Catch ex As Exception
            result.AddResult(False)
        End Try
        Return result.IsRight
    End Function
End Class
