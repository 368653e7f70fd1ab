' Marks two tasks on the open workbook. Mark1 compares cells of the 売上表 sheet with a fixed list of
' expected strings. Mark2 checks that shrink-to-fit is set on C4:C23 of the 商品一覧 sheet and not on
' the cells just outside that block. Each method records its checks in a new clsResult and returns
' that object's IsRight, and any exception adds a False result instead of propagating.
Imports System.Xml.XPath
Imports Microsoft.Office.Interop
Imports System.Windows.Forms

Public Class Q1_09
    Inherits clsExcelQuest

    Protected Overrides Function Mark1() As Boolean
        Dim objResult As New clsResult
        Try
            ' The sheet is looked up by name, so a renamed or missing sheet throws and the handler
            ' records False.
            Dim ws As Excel._Worksheet = _Excel.App.ActiveWorkbook.Sheets("売上表")

            ' Expected values are stored as text, in the order the loop below visits the cells;
            ' the last line holds only three entries, not a full group of nine.
            Dim data() As String = {"№", "40452", "30", "D-100", "オイルdeすべすべ", "ボディケア", "2240", "1", "8960", "9", _
                                    "40455", "30", "B-201", "ほっそりステッパー", "ダイエット食品", "7650", "1", "2380", "18", _
                                    "40457", "20", "B-402", "スリムアップローラー（脚用）", "スリム器具", "2520", "1", "7650", "26", _
                                    "40461", "20", "F-005", "むくみ知らず（スプレー式）", "フェイスケア", "3825", "1", "7650", "35", _
                                    "40463", "20", "D-210", "つるつるフェイスソープ", "スリム器具", "4500", "1", "5950", "45", _
                                    "40467", "50", "S-101", "毎日1分！美白パック（10枚入り）", "フェイスケア", "8330", "2", "3150", "54", _
                                    "40473", "30", "F-111", "毎日1分！美白パック（20枚入り）", "ダイエット食品", "2565", "1", "1800", "64", _
                                    "40477", "10", "S-205", "こんにゃくダイエッター（30食）", "スリム器具", "2380", "1", "10450", "72", _
                                    "40482", "50", "F-007", "スリムアップローラー（脚用）", "ダイエット食品", "2520", "1", "10240", "82", _
                                    "40489", "10", "S-107", "すべすべフェイスソープ", "ボディケア", "2565", "1", "2520", "91", _
                                    "40493", "30", "B-607", "こんにゃくダイエッター（15食）", "ボディケア", "4480", "1", "6300", "99", _
                                    "40498", "10", "D-210", "スリムアップローラー（腕用）", "ダイエット食品", "7650", "1", "20480", "112", _
                                    "40502", "30", "D-210", "つるつるフェイスソープ", "フェイスケア", "8330", "2", "1800", "117", _
                                    "40506", "30", "D-210", "スマートレッグ", "ボディケア", "2565", "1", "14875", "126", _
                                    "40508", "20", "D-007", "毎日1分！美白パック（10枚入り）", "ダイエット食品", "2975", "1", "15300", "136", _
                                    "40512", "30", "B-402", "セルライト撃退！", "ボディケア", "2380", "1", "1615", "147", _
                                    "40515", "20", "S-107", "スマートレッグ", "ボディケア", "3150", "1", "20000", "154", _
                                    "40517", "30", "S-106", "つるつるフェイスソープ", "フェイスケア", "2240", "1", "2520", "162", _
                                    "40519", "20", "S-201", "セルライト撃退！", "ダイエット食品", "10240", "2", "2380", "172", _
                                    "40523", "20", "F-007", "セルライト撃退！", "ボディケア", "4500", "2", "2520", "179", _
                                    "40526", "10", "F-110", "スリムアップローラー（腕用）", "ダイエット食品", "8330", "2", "4480", "189", _
                                    "40530", "30", "D-210", "しっとりジェル（M）", "スリム器具", "2380", "5", "4500", "198", _
                                    "40536", "20", "B-503", "アミノ酸deスリム", "スリム器具", "2975", "1", "15300", "207", _
                                    "40540", "20", "F-110"}

            ' One index picks both the row and the column: the row is 3 + ii and the column cycles
            ' from 1 to 9. So ii = 0 checks A3, ii = 1 checks B4, ii = 9 checks A12 and ii = 10
            ' checks B13.
            For ii As Integer = 0 To (data.Length - 1)
                ' Value2 is converted to String, so a numeric cell holding 2240 equals "2240". An
                ' empty cell gives Nothing, which matches only an empty expected string.
                objResult.AddResult(CType(ws.Cells(3 + ii, ii Mod 9 + 1).Value2, String) = data(ii))
            Next
        Catch ex As Exception
            objResult.AddResult(False)
        End Try

        Return objResult.IsRight
    End Function

    Protected Overrides Function Mark2() As Boolean
        Dim objResult As New clsResult
        Try
            Dim ws As Excel._Worksheet = _Excel.App.ActiveWorkbook.Sheets("商品一覧")

            ' Every cell in rows 4 to 23 of column C must have ShrinkToFit on.
            For ii As Integer = 4 To 23
                objResult.AddResult(ws.Range("C" & ii).ShrinkToFit)
            Next
            ' The four cells checked next lie directly above, below, left of and right of that
            ' block, so applying the setting to a wider range fails.
            objResult.AddResult(Not CBool(ws.Range("C3").ShrinkToFit))
            objResult.AddResult(Not CBool(ws.Range("C24").ShrinkToFit))
            objResult.AddResult(Not CBool(ws.Range("B4").ShrinkToFit))
            objResult.AddResult(Not CBool(ws.Range("D23").ShrinkToFit))

        Catch ex As Exception
            objResult.AddResult(False)
        End Try

        Return objResult.IsRight
    End Function

End Class
