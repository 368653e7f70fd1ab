' Grades a styled price table on the first sheet of the active workbook. Mark1 compares the Style
' names of the header row, the body block and the bordering ranges; Mark2 compares the displayed
' text of a 5×5 block with an expected grid. Each mark returns its clsResult's IsRight value, and
' any exception is recorded as a failure.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop

Public Class Q5_14
    Inherits clsExcelQuest


    Protected Overrides Function Mark1() As Boolean
        Dim result As New clsResult
        Try
            Dim sheet1 As Excel._Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)
            '●セル範囲 A8:E8 には セル スタイル [アクセント 1] が適用されている
            result.AddResult(sheet1.Range("A8:E8").Style.Name = "アクセント 1")
            '●セル範囲 A9:E11 には セル スタイル [20% - アクセント 1 ] が適用されている
            result.AddResult(sheet1.Range("A9:E11").Style.Name = "20% - アクセント 1")

            '●その他のセルは、既定の ブック用 セル スタイル [標準] のままである
            result.AddResult(sheet1.Range("A7:E7").Style.Name = "標準")
            result.AddResult(sheet1.Range("A12:E12").Style.Name = "標準")
            result.AddResult(sheet1.Range("F8:F11").Style.Name = "標準")

        Catch ex As Exception
            result.AddResult(False)
        End Try

        Return result.IsRight
    End Function

    Protected Overrides Function Mark2() As Boolean

        Dim result As New clsResult
        Try
            Dim sheet1 As Excel._Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)
            '●更新された 表 に準じ、セルに正しい内容が記述されていますか
            Dim tempTable(,) As String = New String(4, 4) {}
            tempTable(0, 0) = "レンタルスペース"
            tempTable(0, 1) = "朝（9：00～12：00）"
            tempTable(0, 2) = "昼（13：00～17：00）"
            tempTable(0, 3) = "夜（18：00～21：00）"
            tempTable(0, 4) = "時間延長料金（30分あたり）"
            tempTable(1, 0) = "大広間"
            tempTable(1, 1) = "¥3,800"
            tempTable(1, 2) = "¥5,300"
            tempTable(1, 3) = "¥4,300"
            tempTable(1, 4) = "¥750"
            tempTable(2, 0) = "中広間"
            tempTable(2, 1) = "¥3,100"
            tempTable(2, 2) = "¥4,300"
            tempTable(2, 3) = "¥3,500"
            tempTable(2, 4) = "¥600"
            tempTable(3, 0) = "小広間"
            tempTable(3, 1) = "¥2,400"
            tempTable(3, 2) = "¥3,300"
            tempTable(3, 3) = "¥2,700"
            tempTable(3, 4) = "¥500"
            tempTable(4, 0) = ""
            tempTable(4, 1) = ""
            tempTable(4, 2) = ""
            tempTable(4, 3) = ""
            tempTable(4, 4) = ""

            For i As Integer = 0 To tempTable.GetLength(0) - 1
                For j As Integer = 0 To tempTable.GetLength(1) - 1
                    ' Text is the displayed string, so currency formatting counts; for example,
                    ' tempTable(2, 3) maps to Cells(10, 4), which is cell D10 and must show
                    ' ¥3,500.
                    result.AddResult(clsExcelQuest.CompStr(sheet1.Cells(i + 8, j + 1).Text, tempTable(i, j)))
                Next
            Next
        Catch ex As Exception
            result.AddResult(False)
        End Try
        Return result.IsRight

    End Function

End Class
