Imports Excel = Microsoft.Office.Interop.Excel

''' <summary>Exam 4: each task grades right work as right and one mistake as wrong.</summary>
Public Class Exam4Tests

    <Fact>
    Public Sub Q4_01()
        Using t As New TaskRun("Q4_01")
            Dim ws = t.Sheets("予約", "料金")
            ' The range list has eight separate areas on the first sheet. The later reselection
            ' drops only the final D32 area, and that one missing area is enough to fail the
            ' single check.
            ws(0).Range("D14:E14,G14:H14,F15,E16,H16,G21,F31,D32").Select()
            ws(1).Activate()
            Assert.Equal({True}, t.Grade())
            ' Grade must leave the active sheet as the test set it, so the second sheet is still
            ' active after grading.
            Assert.Same(ws(1), t.App.ActiveWorkbook.ActiveSheet)
            ws(0).Range("D14:E14,G14:H14,F15,E16,H16,G21,F31").Select()
            Assert.Equal({False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q4_02()
        Using t As New TaskRun("Q4_02")
            Dim ws = t.Sheets("食品", "成分表")
            ' Writing one value into every cell of A1:E30 is enough for the first check. Renaming
            ' the second sheet afterwards flips only the second check, so that check depends on
            ' the sheet keeping its name 成分表.
            ws(0).Range("A1:E30").Value = 1
            Assert.Equal({True, True}, t.Grade())
            ws(1).Name = "Sheet2"
            Assert.Equal({True, False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q4_03()
        Using t As New TaskRun("Q4_03")
            Dim ws = t.Sheets("成績")(0)
            ws.Range("I2").Formula = "=AVERAGE($H$5:$H$34)"
            ' Columns D through G are hidden and C stays visible. Hiding C as well is the mistake
            ' that the second check has to catch.
            ws.Columns("D:G").Hidden = True
            Assert.Equal({True, True}, t.Grade())
            ws.Columns("C").Hidden = True
            Assert.Equal({True, False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q4_04()
        Using t As New TaskRun("Q4_04")
            Dim ws = t.Sheets("Sheet1", "Sheet2")
            Dim db As Excel.Databar = ws(0).Range("H4:H33").FormatConditions.AddDatabar()
            ' ColorIndex is set first and Color then overrides it, so the bar ends with the value
            ' from the second assignment.
            db.BarColor.ColorIndex = 38
            db.BarColor.Color = 5920255
            ws(0).PageSetup.Orientation = Excel.XlPageOrientation.xlLandscape
            ws(0).Activate()
            ' The page layout view is switched on only while the first sheet is active. The test
            ' then moves to the second sheet, which is still active when grading runs.
            t.App.ActiveWindow.View = Excel.XlWindowView.xlPageLayoutView
            ws(1).Activate()
            Assert.Equal({True, True}, t.Grade())
            ' Making the second sheet landscape as well is the mistake. Only the first sheet's
            ' orientation is meant to change.
            ws(1).PageSetup.Orientation = Excel.XlPageOrientation.xlLandscape
            Assert.Equal({True, False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q4_05()
        Using t As New TaskRun("Q4_05")
            Dim ws = t.Sheets("Sheet1")(0)
            Dim e3 = ws.Range("E3"), i15 = ws.Range("I15")
            ' Width and height run from E3's top-left corner to I15's bottom-right corner. For
            ' example, width = I15.Left + I15.Width − E3.Left, so the chart covers exactly E3:I15.
            ' Moving the chart 10 points down afterwards fails only the third check.
            Dim shape = ws.Shapes.AddChart(Excel.XlChartType.xlXYScatter, e3.Left, e3.Top, i15.Left + i15.Width - e3.Left, i15.Top + i15.Height - e3.Top)
            ' The series has no name, takes X values from B4:B23 and Y values from C4:C23, and has
            ' plot order 1.
            shape.Chart.SeriesCollection.NewSeries().Formula = "=SERIES(,Sheet1!$B$4:$B$23,Sheet1!$C$4:$C$23,1)"
            shape.Chart.HasLegend = False
            Assert.Equal({True, True, True}, t.Grade())
            shape.Top += 10
            Assert.Equal({True, True, False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q4_07()
        Using t As New TaskRun("Q4_07")
            Dim ws = t.Sheets("1-A", "1-B", "1-C", "1-A (2)")
            ' Index 3 is the copied sheet 1-A (2). It gets the same title and bold header row as
            ' the original 1-A.
            For Each sheet In {ws(0), ws(3)}
                sheet.Range("A1").Value = "部品表"
                sheet.Range("A1:C1").Font.Bold = True
            Next
            ws(1).Tab.ColorIndex = 33
            Assert.Equal({True, True}, t.Grade())
            ' Filling B4 on the copy alone is expected to fail the first check, while the tab
            ' colour check stays true.
            ws(3).Range("B4").Interior.Color = 255
            Assert.Equal({False, True}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q4_08()
        Using t As New TaskRun("Q4_08")
            Dim ws = t.Sheets("成分表", "チェック表")(0)
            ws.Range("A12").Value = "※チェック表を参照する"
            ' The hyperlink has an empty address and a sub-address inside the workbook, so
            ' clicking it jumps to A1 of チェック表 and shows the given screen tip.
            ws.Range("A12").Hyperlinks.Add(ws.Range("A12"), "", "チェック表!A1", "チェック表を表示")
            ws.Range("H7").Value = "DHA"
            Assert.Equal({True, True}, t.Grade())
            ' Once H7 also has a comment, the second check rejects it, even though the cell text
            ' is still DHA.
            ws.Range("H7").AddComment("田中:ドコサヘキサエン酸")
            Assert.Equal({True, False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q4_09()
        Using t As New TaskRun("Q4_09")
            Dim ws = t.Sheets("東日本", "西日本")
            ' The string holds 32 semicolon-separated values, which are four records of eight
            ' fields each.
            Dim cells = "伝票№;2011/4/1;東京;金田良子;デジタルカメラ活用;1,000;60;25,000;122;2011/4/2;埼玉;山崎健一;はじめてでもわかるJava入門;2,800;15;27,000;112;2011/4/14;埼玉;牧野聡子;事例で学ぶ個人情報保護;2,000;20;54,000;123;2011/4/24;新潟;近藤次郎;はじめてでもわかるJava入門;2,800;10;2,149,000".Split(";"c)
            For i = 0 To cells.Length - 1
                ' Row i+3 and column (i Mod 8)+1 put each value on its own row. For example, i = 0
                ' lands in A3, i = 1 in B4 and i = 8 in A11, so the values form a staggered
                ' pattern, and the first check still accepts that layout.
                ws(0).Cells(i + 3, i Mod 8 + 1).Value = cells(i)
            Next
            Assert.Equal({True, True}, t.Grade())
            ' Asking for the sheets again with an extra entry 全国 is the mistake here, and after it
            ' the second check turns false.
            t.Sheets("東日本", "西日本", "全国")
            Assert.Equal({True, False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q4_10()
        Using t As New TaskRun("Q4_10")
            Dim ws = t.Sheets("講座")(0)
            ' Only C4:C31 and the listed D cells wrap. The top alignment covers the whole block
            ' C4:E31, and extending it to F10 outside that block fails the second check.
            ws.Range("C4:C31,D4,D12:D15,D20:D23").WrapText = True
            ws.Range("C4:E31").VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Assert.Equal({True, True}, t.Grade())
            ws.Range("F10").VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Assert.Equal({True, False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q4_11()
        Using t As New TaskRun("Q4_11")
            Dim ws = t.Sheets("Sheet1")(0)
            For Each a In {"F1:G1", "F2:G2"}
                ' Each two-cell range is merged and then centred. Widening the second merge to
                ' F2:H2 later fails the first check.
                ws.Range(a).Merge()
                ws.Range(a).HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Next
            ' The workbook-level name 基本給 points at the absolute range E5:E15. The second check
            ' stays true after the merge mistake, so it does not depend on the merged cells.
            t.App.ActiveWorkbook.Names.Add("基本給", "=Sheet1!$E$5:$E$15")
            Assert.Equal({True, True}, t.Grade())
            ws.Range("F2:H2").Merge()
            Assert.Equal({False, True}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q4_12()
        Using t As New TaskRun("Q4_12")
            Dim ws = t.Sheets("講座一覧", "開始日一覧")
            ws(0).Range("B4").Interior.Color = 255
            For Each r In {ws(0).Range("B4"), ws(1).Range("B4:B38")}
                ' The same list validation, with source =講座, goes on one cell of the first sheet
                ' and on B4:B38 of the second. Adding it to B39 too, one row past the list, fails
                ' the first check.
                r.Validation.Add(3, 1, 1, "=講座")
            Next
            ' Step 2 colours only the even rows B4, B6 … B38, which is 18 cells in all.
            For i = 4 To 38 Step 2
                ws(1).Range("B" & i).Interior.Color = 14610923
            Next
            Dim names = t.App.ActiveWorkbook.Names
            names.Add("講座詳細", "=講座一覧!$B$4:$H$38")
            Assert.Equal({True, True}, t.Grade())
            ws(1).Range("B39").Validation.Add(3, 1, 1, "=講座")
            Assert.Equal({False, True}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q4_13()
        Dim chart = "<c:valAx><c:axPos val=""b""/><c:title><c:tx><c:rich><a:p><a:r><a:t>身長</a:t></a:r></a:p></c:rich></c:tx></c:title></c:valAx>"
        ' The dictionary maps the chart's part path to XML wrapped by TaskRun.Part. That XML
        ' carries a value axis titled 身長, and the second check stays true across the style change.
        Using t As New TaskRun("Q4_13", New Dictionary(Of String, String) From {{"xl/charts/chart1.xml", TaskRun.Part(chart)}})
            Dim c = t.Sheets("身体測定")(0).Shapes.AddChart(Excel.XlChartType.xlXYScatter).Chart
            ' The first check accepts style 38 and rejects style 2.
            c.ChartStyle = 38
            Assert.Equal({True, True}, t.Grade())
            c.ChartStyle = 2
            Assert.Equal({False, True}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q4_14()
        Using t As New TaskRun("Q4_14")
            Dim ws = t.Sheets("ホテル")(0)
            ' The table covers A3:F40. The next two filters limit column 4 to one city and column
            ' 5 to either of two ratings, passed with operator 2.
            ws.ListObjects.Add(1, ws.Range("A3:F40"))
            ws.Range("A3:F40").AutoFilter(4, "=パリ")
            ws.Range("A3:F40").AutoFilter(5, "=★★★★", 2, "=★★★★★")
            t.App.DisplayFullScreen = True
            Assert.Equal({True, True}, t.Grade())
            ' Filtering column 4 again on a different city replaces the earlier criterion, and
            ' this fails the second check.
            ws.Range("A3:F40").AutoFilter(4, "=ローマ")
            Assert.Equal({True, False}, t.Grade())
            ' Closing the quest is expected to turn full-screen display off again, undoing the
            ' setting made before grading.
            t.Quest.Close()
            Assert.False(t.App.DisplayFullScreen)
        End Using
    End Sub

    <Fact>
    Public Sub Q4_15()
        Using t As New TaskRun("Q4_15")
            Dim ws = t.Sheets("昇給")(0)
            ' TaskRun.Fill takes the sheet followed by address and value pairs. Here there are
            ' seven pairs: the rates go into B17:F17 and the labels into A17 and B16.
            TaskRun.Fill(ws, "B17", "0.048", "C17", "0.038", "D17", "0.028", "E17", "0.018", "F17", "0.008", "A17", "昇給率", "B16", "A")
            ws.PageSetup.Orientation = Excel.XlPageOrientation.xlLandscape
            ws.PageSetup.PrintGridlines = True
            ws.PageSetup.PrintHeadings = True
            Assert.Equal({True, True}, t.Grade())
            ' Changing D17's displayed text away from what Fill wrote fails the first check only.
            ws.Range("D17").Text = "2.8%"
            Assert.Equal({False, True}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q4_16()
        Using t As New TaskRun("Q4_16")
            Dim ws = t.Sheets("成分表", "チェック表", "一覧")
            ' vbLf puts the author prefix and the note on separate lines, and this two-line
            ' comment is accepted.
            ws(0).Range("H7").AddComment("田中:" & vbLf & "ドコサヘキサエン酸")
            Assert.Equal({True, True}, t.Grade())
            ' A second comment on the neighbouring cell I7 is the mistake for the second check.
            ws(0).Range("I7").AddComment("田中:DHA")
            Assert.Equal({True, False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q4_17()
        Using t As New TaskRun("Q4_17")
            ' The group draws one sparkline in each of the 11 cells N4:N14, each from the matching
            ' row of B4:M14.
            Dim group = t.Sheets("気温")(0).Range("N4:N14").SparklineGroups.Add(Excel.XlSparkType.xlSparkLine, "B4:M14")
            group.Axes.Vertical.MinScaleType = Excel.XlSparkScale.xlSparkScaleGroup
            group.Points.Markers.Visible = True
            Assert.Equal({True, True, True}, t.Grade())
            ' Extending the source to B4:M15 gives 12 source rows for 11 sparkline cells. Both of
            ' the first two checks then fail, while the third stays true.
            group.SourceData = "B4:M15"
            Assert.Equal({False, False, True}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q4_18()
        Using t As New TaskRun("Q4_18")
            Dim ws = t.Sheets("成績")(0)
            For c = 4 To 8
                ' Columns 4 to 8 are D to H. Each row-4 cell takes the MAX of its own column over
                ' rows 7 to 36, with the reference text built by clsExcelQuest.GetRangeString.
                ws.Cells(4, c).Formula = "=MAX(" & clsExcelQuest.GetRangeString(c, 7, False, True) & ":" & clsExcelQuest.GetRangeString(c, 36, False, True) & ")"
            Next
            ' The rule is anchored at A7 with $H7, so the column stays H while the row follows
            ' each cell. For example, a cell in row 20 tests $H20>=30, so the whole row is
            ' highlighted together.
            Dim fc As Excel.FormatCondition = ws.Range("A7:H36").FormatConditions.Add(Excel.XlFormatConditionType.xlExpression, Nothing, "=$H7>=30")
            fc.Interior.Color = 0
            fc.Font.Bold = True
            Assert.Equal({True, True}, t.Grade())
            ' Replacing D4 with a plain relative MAX over D7:D36 fails the first check.
            ws.Range("D4").Formula = "=MAX(D7:D36)"
            Assert.Equal({False, True}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q4_19()
        Using t As New TaskRun("Q4_19")
            Dim ws = t.Sheets("申込状況", "開始日一覧", "講座一覧")
            Dim link = t.App.ActiveWorkbook.Styles.Add("ハイパーリンク")
            link.Font.Name = "HG丸ｺﾞｼｯｸM-PRO"
            link.Font.Size = 10
            ws(0).PageSetup.PrintTitleColumns = "$A:$A"
            ' For rows 4 to 38, the second sheet's B and C cells link to the same cells on 講座一覧,
            ' and on even rows B:C of the third sheet get the fill colour. A link added in C39,
            ' beyond row 38, fails the third check.
            For r = 4 To 38
                For Each c In {"B", "C"}
                    ws(1).Range(c & r).Formula = "=講座一覧!" & c & r
                Next
                If r Mod 2 = 0 Then ws(2).Range("B" & r & ":C" & r).Interior.Color = 14610923
            Next
            ws(1).Range("B3").Value = "講座番号"
            Assert.Equal({True, True, True}, t.Grade())
            ws(1).Range("C39").Formula = "=講座一覧!C39"
            Assert.Equal({True, True, False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q4_20()
        Using t As New TaskRun("Q4_20")
            Dim ws = t.Sheets("来場者")(0)
            ' NumberFormatLocal takes the format in local syntax, including the era code ggge and
            ' the quoted literal characters 年, 月 and 日.
            ws.Range("D3:D13").NumberFormatLocal = "ggge""年""m""月""d""日"""
            ws.Range("B18:F18").NumberFormat = "0""人"""
            t.App.ActiveWorkbook.CustomDocumentProperties.Add("最終確認者", False, 4, "山田花子")
            Assert.Equal({True, True, True}, t.Grade())
            ' Giving B17 the same 人 format, one row above the range B18:F18, fails the second
            ' check.
            ws.Range("B17").NumberFormat = "0""人"""
            Assert.Equal({True, False, True}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q4_06()
        Using t As New TaskRun("Q4_06")
            Dim ws = t.Sheets("東日本", "西日本")
            ws(1).Columns("D").Hidden = True
            ' The 32 entries place the header 数量 in G3, thirty quantities in G4:G33 and the total
            ' in G34.
            Dim west = "数量;50;40;28;42;21;60;26;20;20;20;35;40;50;80;42;15;30;30;75;45;35;20;80;55;30;40;30;50;35;60;1,204".Split(";"c)
            For i = 0 To west.Length - 1
                ws(1).Range("G" & (i + 3)).Value = west(i)
            Next
            ' Rows 4 to 34 on both sheets get H = E*F, but only 西日本 also gets the #,##0 format.
            For i = 4 To 34
                ws(0).Range("H" & i).Formula = "=E" & i & "*F" & i
                ws(1).Range("H" & i).Formula = "=E" & i & "*F" & i
                ws(1).Range("H" & i).NumberFormat = "#,##0"
            Next
            t.App.ActiveWorkbook.BuiltinDocumentProperties("Author").Value = "サンプル出版"
            Assert.Equal({True, True}, t.Grade())
            ' A comment on A1 of 東日本 is enough to fail the second check.
            ws(0).Range("A1").AddComment("田中:確認")
            Assert.Equal({True, False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q4_21()
        Using t As New TaskRun("Q4_21")
            Dim ws = t.Sheets("19歳以上", "表彰")
            For c = 4 To 8
                ' col joins the references GetRangeString builds for rows 7 and 36 of column c.
                ' AVERAGEIFS then averages that column where C7:C36 equals C4.
                Dim col = clsExcelQuest.GetRangeString(c, 7) & ":" & clsExcelQuest.GetRangeString(c, 36)
                ws(0).Cells(4, c).Formula = "=AVERAGEIFS(" & col & ",$C$7:$C$36,$C$4)"
            Next
            ' I4 shows 特別表彰 only when C4 is below 17 and H4, the sum of D4:G4, is at least 30. For
            ' example, C4 = 16 with H4 = 30 gives 特別表彰, while C4 = 17 gives 対象外.
            TaskRun.Fill(ws(1), "I4", "=IF(AND(C4<17,H4>=30),""特別表彰"",""対象外"")", "I3", "ジュニア表彰", "H4", "=SUM(D4:G4)")
            Assert.Equal({True, True}, t.Grade())
            ' An extra formula in J4 is the mistake for the second check.
            ws(1).Range("J4").Formula = "=I4"
            Assert.Equal({True, False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q4_22()
        Using t As New TaskRun("Q4_22")
            Dim art = t.Sheets("健康")(0).Shapes.AddSmartArt(New Microsoft.Office.Core.SmartArtLayout With {.Name = "ターゲット"}).SmartArt
            For Each label In {"規則正しい生活", "バランスのよい食事", "適度な運動", "十分な睡眠"}
                ' Nodes are added in order, so node 3 holds 適度な運動. Renaming it later fails the
                ' first check.
                art.Nodes.Add().TextFrame2.TextRange.Text = label
            Next
            art.QuickStyle.Name = "パウダー"
            art.Color.Name = "グラデーション - アクセント 4"
            Assert.Equal({True, True}, t.Grade())
            art.Nodes(3).TextFrame2.TextRange.Text = "運動"
            Assert.Equal({False, True}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q4_23()
        Using t As New TaskRun("Q4_23")
            Dim ws = t.Sheets("予約")(0)
            Dim rules = ws.Range("F5:F34").FormatConditions
            ' The first rule highlights cells equal to the text ツイン. The second uses a
            ' contains-text formula whose relative F5 follows each cell of F5:F34.
            CType(rules.Add(Excel.XlFormatConditionType.xlCellValue, Excel.XlFormatConditionOperator.xlEqual, "=""ツイン"""), Excel.FormatCondition).Interior.Color = &HC0FF&
            Dim singleRoom As Excel.FormatCondition = rules.Add(Excel.XlFormatConditionType.xlTextString, Nothing, "=NOT(ISERROR(SEARCH(""シングル"",F5)))")
            singleRoom.Interior.Color = &H50B4F8
            Dim fc As Excel.FormatCondition = ws.Range("H5:H34").FormatConditions.Add(Excel.XlFormatConditionType.xlCellValue, Excel.XlFormatConditionOperator.xlLessEqual, "=12000")
            fc.Interior.Color = &HFFFF&
            ' The H rule is added first as less-than-or-equal, and the second check rejects that.
            ' Switching the operator to greater-than makes both checks pass, so the expected rule
            ' is above 12000.
            Assert.Equal({True, False}, t.Grade())
            fc.Operator = Excel.XlFormatConditionOperator.xlGreater
            Assert.Equal({True, True}, t.Grade())
            ' Adding the same rule on H35, outside H5:H34, fails the second check again.
            ws.Range("H35").FormatConditions.Add(Excel.XlFormatConditionType.xlCellValue, Excel.XlFormatConditionOperator.xlGreater, "=12000")
            Assert.Equal({True, False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q4_24()
        Using t As New TaskRun("Q4_24")
            Dim ws = t.Sheets("案内")(0)
            For i = 16 To 25
                ' i runs from 16 to 25 but skips rows 19 to 21. Rows 16 to 18 merge D:E and rows
                ' 22 to 25 merge B:F; for example, i = 17 gives D17:E17 and i = 23 gives B23:F23,
                ' each left-aligned.
                If i <= 18 OrElse i >= 22 Then
                    Dim block = ws.Range(If(i <= 18, "D" & i & ":E" & i, "B" & i & ":F" & i))
                    block.Merge()
                    block.HorizontalAlignment = Excel.Constants.xlLeft
                End If
            Next
            ' Hiding 21:26 and then showing rows 21 and 26 again leaves exactly rows 22 to 25
            ' hidden. Showing row 24 later fails the second check.
            ws.Rows("21:26").Hidden = True
            ws.Rows("21").Hidden = False
            ws.Rows("26").Hidden = False
            Assert.Equal({True, True}, t.Grade())
            ws.Rows("24").Hidden = False
            Assert.Equal({True, False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q4_25()
        Using t As New TaskRun("Q4_25")
            Dim ws = t.Sheets("試算")(0)
            For r = 5 To 9
                For c = 2 To 5
                    ' The twenty cells B5:E9 each multiply their row's A value by 1 plus the row-4
                    ' rate of their own column. For example, C7 uses $A7 and column 3 of row 4.
                    ws.Cells(r, c).Formula = "=$A" & r & "*(1+" & clsExcelQuest.GetRangeString(c, 4, False, True) & ")"
                Next
            Next
            Assert.Equal({True}, t.Grade())
            ' A SUM in E10, just below the filled block, is enough to fail the single check.
            ws.Range("E10").Formula = "=SUM(E5:E9)"
            Assert.Equal({False}, t.Grade())
        End Using
    End Sub
End Class
