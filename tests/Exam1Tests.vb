Imports Excel = Microsoft.Office.Interop.Excel

''' <summary>Exam 1: each task grades right work as right and one mistake as wrong.</summary>
Public Class Exam1Tests

    <Fact>
    Public Sub Q0_00()
        Using run As New TaskRun("Q0_00")
            ' AfterOpen's blank workbook is the only one; Mark2 and Mark3 throw unless Mark1 ran first.
            Assert.Equal(1, run.App.Workbooks.Count)
            ' Grade gives one result per mark, so its length is the number of marks: three here,
            ' against one to three for the tasks below.
            Assert.Equal(3, run.Grade().Length)
        End Using
    End Sub

    <Fact>
    Public Sub Q1_01()
        Using t As New TaskRun("Q1_01")
            Dim ws = t.Sheets("年間", "4Q")
            ' The chart shape is reached through OLEFormat.Object as a ChartObject so that its
            ' ShapeRange fill can be set; it sits at 0, 0 with a size of 429.75 by 333.45 points.
            Dim co As Excel.ChartObject = ws(0).Shapes.AddChart(Nothing, 0, 0, 429.75, 333.45).OLEFormat.Object
            co.ShapeRange.Fill.GradientVariant = 1
            Dim ps = ws(1).PageSetup
            ' &B turns bold on and off around the text, &D puts in the date and &P the page
            ' number, the standard Excel header and footer codes.
            ps.LeftFooter = "&B社外秘&B" : ps.CenterFooter = "&D" : ps.RightFooter = "&P ページ"
            Assert.Equal({True, True}, t.Grade())
            ' A first-page header on top of the three footers turns the second mark wrong, while
            ' the chart mark stays right.
            ps.FirstPage.LeftHeader.Text = "社外秘"
            Assert.Equal({True, False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q1_02()
        Using t As New TaskRun("Q1_02")
            Dim ws = t.Sheets("売上表", "対策")
            ' PrintTitleRows "$3:$3" repeats row 3 at the top of every printed page of 売上表.
            ws(0).PageSetup.PrintTitleRows = "$3:$3"
            ws(1).Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeRectangle, 0, 0, 9, 9)
            ' The SmartArt comes from a layout picked by name, and is then reversed and given a
            ' quick style, also by name; the rectangle added just before stays beside it.
            Dim art = ws(1).Shapes.AddSmartArt(New Microsoft.Office.Core.SmartArtLayout With {.Name = "段違いステップ"}).SmartArt
            art.Reverse = Microsoft.Office.Core.MsoTriState.msoTrue
            art.QuickStyle.Name = "サンセット"
            Assert.Equal({True, True}, t.Grade())
            ' Only the quick style name changes here, and the second mark turns wrong, so that
            ' mark depends on the style name.
            art.QuickStyle.Name = "白枠"
            Assert.Equal({True, False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q1_03()
        Using t As New TaskRun("Q1_03")
            ' The XPS file is written into the current study folder and deleted at the end, so it
            ' is not left over for later runs.
            Dim xps = IO.Path.Combine(t.Quest.StudyCurrentFolderPath, "集計.xps")
            Dim ws = t.Sheets("売上日報")(0)
            ws.Range("B4").AddComment("a:b")
            ws.Range("B75").AddComment("a:c")
            ' New Byte(32499) {} has upper bound 32499, so the file holds 32,500 zero bytes;
            ' 33,001 bytes below turns the second mark wrong, so that mark judges the file by its
            ' size.
            IO.File.WriteAllBytes(xps, New Byte(32499) {})
            Assert.Equal({True, True}, t.Grade())
            IO.File.WriteAllBytes(xps, New Byte(33000) {})
            Assert.Equal({True, False}, t.Grade())
            IO.File.Delete(xps)
        End Using
    End Sub

    <Fact>
    Public Sub Q1_04()
        Using t As New TaskRun("Q1_04")
            Dim ws = t.Sheets("1Q", "2Q")
            For i = 6 To 10
                ' For i = 6 this writes =IF(C6>=B6,"○","×"), one formula for each row from D6 to
                ' D10.
                ws(0).Range("D" & i).Formula = "=IF(C" & i & ">=B" & i & ",""○"",""×"")"
            Next
            ' Color 255 is pure red, since Excel packs red into the low byte; only D6 and D8 are
            ' filled.
            ws(0).Range("D6").Interior.Color = 255
            ws(0).Range("D8").Interior.Color = 255
            ws(0).PageSetup.Orientation = Excel.XlPageOrientation.xlLandscape
            ws(0).PageSetup.CenterHorizontally = True
            ws(0).PageSetup.CenterVertically = True
            Assert.Equal({True, True}, t.Grade())
            ' Filling D9 as well turns the first mark wrong, so that mark checks which cells of
            ' D6:D10 are red, not merely that some are.
            ws(0).Range("D9").Interior.Color = 255
            Assert.Equal({False, True}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q1_05()
        Using t As New TaskRun("Q1_05")
            ' The second workbook is looked up in Workbooks by its file name, which the stub
            ' matches without regard to case.
            Dim other = t.App.Workbooks("飲料ギフト売上表.xlsx")
            Dim mine = t.Sheets("関西")(0)
            mine.Range("B12").Formula = "=B4/$J4"
            other.Sheets(1).Name = "関東"
            ' The first sheet of the other book has just been renamed; 関西 goes after it and 九州
            ' after 関西, giving 関東, 関西, 九州 at the front.
            Dim kansai = other.Sheets.Add(After:=other.Sheets(1))
            kansai.Name = "関西"
            other.Sheets.Add(After:=kansai).Name = "九州"
            TaskRun.Fill(kansai, "A4", "大阪", "A5", "京都", "A6", "兵庫", "A7", "和歌山", "A8", "関西合計")
            Assert.Equal({True, True}, t.Grade())
            ' A second formula in C12 of 関西 turns the first mark wrong, so that mark looks past
            ' B12 as well.
            mine.Range("C12").Formula = "=C4/$J4"
            Assert.Equal({False, True}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q1_06()
        Using t As New TaskRun("Q1_06")
            Dim ws = t.Sheets("売上表", "商品一覧", "対策")
            ' Twelve cells of column D all get the same code, B-201.
            For Each a In {"D27", "D31", "D41", "D55", "D81", "D105", "D111", "D125", "D167", "D171", "D181", "D195"}
                ws(0).Range(a).Value = "B-201"
            Next
            ws(0).Range("I210").Formula = "=SUM(I4:I210)"
            ws(0).Range("A213").Value = "210件"
            ws(1).Columns("C:F").Hidden = True
            Dim ans = {"№", "B-201", "10%", "1,800", "4", "F-007", "20%", "1,615", "8", "F-110", "10%", "2,520", "12", "S-107", "20%", "6,630", "16", "D-210", "5%", "9,500", "20"}
            For i = 0 To ans.Length - 1
                ' Mod binds tighter than +, so the column is 9 + (i Mod 4): each value gets its
                ' own row from row 2 down, with columns cycling I, J, K, L; i = 5 (F-007) lands in
                ' row 7, column J.
                ws(2).Cells(2 + i, 9 + i Mod 4).Value = ans(i)
            Next
            Assert.Equal({True, True}, t.Grade())
            ' Hiding column G on 商品一覧 besides C:F turns the second mark wrong, so that mark checks
            ' exactly which columns are hidden.
            ws(1).Columns("G").Hidden = True
            Assert.Equal({True, False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q1_07()
        Using t As New TaskRun("Q1_07")
            Dim ws = t.Sheets("売上")(0)
            ' Step 5 visits rows 7, 12, 17, 22, 27 and 32, six rows in all.
            For i = 7 To 32 Step 5
                ' Each row gets a column sparkline in G over its own C:F values, and a data bar on
                ' those same cells.
                ws.Range("G" & i).SparklineGroups.Add(Excel.XlSparkType.xlSparkColumn, "C" & i & ":F" & i)
                Dim db As Excel.Databar = ws.Range("C" & i & ":F" & i).FormatConditions.AddDatabar()
                db.BarColor.ColorIndex = 45
                db.BarColor.Color = 2668287
            Next
            Assert.Equal({True, True}, t.Grade())
            ' A data bar on B12, outside every C:F range, turns the second mark wrong.
            ws.Range("B12").FormatConditions.AddDatabar()
            Assert.Equal({True, False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q1_08()
        Dim pic = "<xdr:pic><xdr:blipFill><a:blip><a:extLst><a:ext><a14:imgProps><a14:imgLayer><a14:imgEffect>{0}</a14:imgEffect></a14:imgLayer></a14:imgProps></a:ext></a:extLst></a:blip></xdr:blipFill></xdr:pic>"
        ' String.Format puts the effect element into {0}: drawing1 gets artisticLightScreen and
        ' drawing2 gets sharpenSoften with amount 50000, each passed to TaskRun.Part under its
        ' package part name.
        Using t As New TaskRun("Q1_08", New Dictionary(Of String, String) From {
                {"xl/drawings/drawing1.xml", TaskRun.Part(String.Format(pic, "<a14:artisticLightScreen/>"))},
                {"xl/drawings/drawing2.xml", TaskRun.Part(String.Format(pic, "<a14:sharpenSoften amount=""50000""/>"))}})
            Dim ws = t.Sheets("在庫")(0)
            Dim range = ws.Range("A3:D40")
            ' Filter fields count from the range's left column, so field 2 is column B and field 4
            ' is column D.
            range.AutoFilter(2, "<=30")
            range.AutoFilter(4, ">250")
            Assert.Equal({True, True}, t.Grade())
            ' A third filter on column C turns the second mark wrong.
            range.AutoFilter(3, "=1")
            Assert.Equal({True, False}, t.Grade())
        End Using
    End Sub


    <Fact>
    Public Sub Q1_09()
        Using t As New TaskRun("Q1_09")
            Dim ws = t.Sheets("売上表", "商品一覧")
            Dim data = ("№,40452,30,D-100,オイルdeすべすべ,ボディケア,2240,1,8960,9,40455,30,B-201,ほっそりステッパー,ダイエット食品,7650,1,2380,18,40457,20,B-402,スリムアップローラー（脚用）,スリム器具,2520,1,7650,26,40461,20,F-005,むくみ知らず（スプレー式）,フェイスケア,3825,1,7650,35,40463,20,D-210,つるつるフェイスソープ,スリム器具,4500,1,5950,45,40467,50,S-101,毎日1分！美白パック（10枚入り）,フェイスケア,8330,2,3150,54,40473,30,F-111,毎日1分！美白パック（20枚入り）,ダイエット食品,2565,1,1800,64,40477,10,S-205,こんにゃくダイエッター（30食）,スリム器具,2380,1,10450,72,40482,50,F-007,スリムアップローラー（脚用）,ダイエット食品,2520,1,10240,82,40489,10,S-107,すべすべフェイスソープ,ボディケア,2565,1,2520,91,40493,30,B-607,こんにゃくダイエッター（15食）,ボディケア,4480,1,6300,99,40498,10,D-210,スリムアップローラー（腕用）,ダイエット食品,7650,1,20480,112,40502,30,D-210,つるつるフェイスソープ,フェイスケア,8330,2,1800,117,40506,30,D-210,スマートレッグ,ボディケア,2565,1,14875,126,40508,20,D-007,毎日1分！美白パック（10枚入り）,ダイエット食品,2975,1,15300,136,40512,30,B-402,セルライト撃退！,ボディケア,2380,1,1615,147,40515,20,S-107,スマートレッグ,ボディケア,3150,1,20000,154,40517,30,S-106,つるつるフェイスソープ,フェイスケア,2240,1,2520,162,40519,20,S-201,セルライト撃退！,ダイエット食品,10240,2,2380,172,40523,20,F-007,セルライト撃退！,ボディケア,4500,2,2520,179,40526,10,F-110,スリムアップローラー（腕用）,ダイエット食品,8330,2,4480,189,40530,30,D-210,しっとりジェル（M）,スリム器具,2380,5,4500,198,40536,20,B-503,アミノ酸deスリム,スリム器具,2975,1,15300,207,40540,20,F-110").Split(","c)
            For i = 0 To data.Length - 1
                ' Mod binds tighter than +, so the column is (i Mod 9) + 1: each value gets its
                ' own row from row 3 down, with columns cycling A to I; i = 9 (40455) lands in
                ' A12.
                ws(0).Cells(3 + i, i Mod 9 + 1).Value = data(i)
            Next
            ' VB date literals read month first, so this is 1 October 2010.
            ws(0).Range("B4").Value = #10/1/2010#
            ws(1).Range("C4:C23").ShrinkToFit = True
            Assert.Equal({True, True}, t.Grade())
            ' Shrinking C24 as well turns the second mark wrong, so that mark checks that the
            ' shrink range ends at C23.
            ws(1).Range("C24").ShrinkToFit = True
            Assert.Equal({True, False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q1_10()
        Using t As New TaskRun("Q1_10")
            Dim ws = t.Sheets("日報")(0)
            ' A1:F1 is merged first, and then A1, the merged cell's top-left, is centered.
            ws.Range("A1:F1").Merge()
            ws.Range("A1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            ws.Range("F2").Value = "担当：田中"
            ws.Range("F2").Hyperlinks.Add(ws.Range("F2"), "mailto:tanaka.hanako@mail.example?subject=売上日報")
            Assert.Equal({True, True}, t.Grade())
            ' A second mail link on G2 turns the second mark wrong, even though the link on F2 is
            ' left as it was.
            ws.Range("G2").Hyperlinks.Add(ws.Range("G2"), "mailto:tanaka.hanako@mail.example")
            Assert.Equal({True, False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q1_11()
        Using t As New TaskRun("Q1_11")
            Dim ws = t.Sheets("売上表")(0)
            t.App.ActiveWorkbook.Names.Add("一般飲料", "=売上表!$B$19:$D$19")
            ' The formula refers to the defined name, not to its cells.
            ws.Range("K3").Formula = "=SUM(一般飲料)"
            Assert.Equal({True}, t.Grade())
            ' Writing the same cells, B19:D19, directly makes the mark wrong, so the mark looks
            ' for the name in the formula, not only at the sum.
            ws.Range("K3").Formula = "=SUM(B19:D19)"
            Assert.Equal({False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q1_12()
        Using t As New TaskRun("Q1_12")
            Dim ws = t.Sheets("1Q", "2Q")
            ' AutoRecover.Time starts at 10 minutes before the task changes it.
            Assert.Equal(10, t.App.AutoRecover.Time)
            t.App.AutoRecover.Time = 5
            ws(0).Activate()
            ' NewWindow starts on the book's active sheet and becomes the book's active window,
            ' which is why 1Q is activated just before it.
            Dim w2 = t.App.ActiveWorkbook.NewWindow()
            ws(1).Activate()
            Dim w1 = t.App.Windows(1)
            ' The windows sit side by side, with w2 starting one point to the right of w1's right
            ' edge at 300.
            w1.Left = 0 : w1.Width = 300 : w2.Left = 301 : w2.Width = 300
            Assert.Equal({True, True}, t.Grade())
            ' Moving w2 down to top 20 turns the second mark wrong, even though the left and width
            ' values stay as set.
            w2.Top = 20
            Assert.Equal({True, False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q1_13()
        Using t As New TaskRun("Q1_13")
            Dim ws = t.Sheets("年表")(0)
            ' vbLf splits the comment into an author line and a text line.
            ws.Range("C3").AddComment("田中:" & vbLf & "年代を追加すること")
            ' The page break goes above row 44.
            ws.HPageBreaks.Add(ws.Range("A44"))
            Assert.Equal({True, True}, t.Grade())
            ' Replacing the text with a single line of different words turns the first mark wrong.
            ws.Range("C3").Comment.Text("田中:年代を確認すること")
            Assert.Equal({False, True}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q1_14()
        Using t As New TaskRun("Q1_14")
            Dim ws = t.Sheets("年間", "1Q", "2Q", "3Q", "4Q")
            TaskRun.Fill(ws(0), "B13", "=('2Q'!G7-'1Q'!G7)/'1Q'!G7", "B12", "増加率", "B14", "='3Q'!G7-'2Q'!G7/'2Q'!G7", "A13", "1Q - 2Q")
            Dim colors = {3, 50, 29, 42}
            For i = 1 To 4
                ws(i).Tab.ColorIndex = colors(i - 1)
                ' colors(i - 1) gives sheet i its ColorIndex; ThemeColor then takes Accent2 for i
                ' = 1 up to Accent5 for i = 4, since the accent members are numbered in a row.
                ws(i).Tab.ThemeColor = Excel.XlThemeColor.xlThemeColorAccent2 + i - 1
            Next
            Assert.Equal({True, True}, t.Grade())
            ' Coloring the tab of 年間 turns the second mark wrong, so that mark also covers the
            ' first sheet, which is left uncolored.
            ws(0).Tab.ColorIndex = 3
            Assert.Equal({True, False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q1_15()
        Dim pic = "<xdr:pic><xdr:blipFill><a:blip><a:extLst><a:ext><a14:imgProps><a14:imgLayer><a14:imgEffect><a14:artisticGlowDiffused/></a14:imgEffect><a14:imgEffect><a14:backgroundRemoval/></a14:imgEffect></a14:imgLayer></a14:imgProps></a:ext></a:extLst></a:blip></xdr:blipFill></xdr:pic>"
        Using t As New TaskRun("Q1_15", New Dictionary(Of String, String) From {{"xl/drawings/drawing1.xml", TaskRun.Part(pic)}})
            Dim ps = t.Sheets("案内")(0).PageSetup
            ' The top and bottom margins match each other, as do the left and right, and the
            ' header and footer margins.
            ps.TopMargin = 99.215 : ps.BottomMargin = 99.215 : ps.LeftMargin = 85.035 : ps.RightMargin = 85.035
            ps.HeaderMargin = 70.865 : ps.FooterMargin = 70.865
            Assert.Equal({True, True}, t.Grade())
            ' A footer margin of 70.87, only 0.005 points off the 70.865 set above, already turns
            ' the second mark wrong.
            ps.FooterMargin = 70.87
            Assert.Equal({True, False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q1_16()
        Using t As New TaskRun("Q1_16")
            Dim ws = t.Sheets("成績")(0)
            ' The window is split at row 13, and its first pane is then scrolled to row 24.
            t.App.ActiveWindow.SplitRow = 13
            t.App.ActiveWindow.Panes(1).ScrollRow = 24
            Dim values = "担当者,205000,256021,241200,672152,担当者,385021,325021,346210,879220,担当者,342102,232150,413405,875531,担当者,132520,135256,324150,1248366,担当者,624510,326503,295487,1315310,担当者,235200,369210,235200,636100".Split(","c)
            For i = 0 To 29
                ' Mod binds tighter than +, so the column is (i Mod 5) + 2: each value gets its
                ' own row from row 2 down, with columns cycling B to F; i = 0 lands in B2 and i =
                ' 4 in F6.
                Dim c As Excel.Range = ws.Cells(i + 2, i Mod 5 + 2)
                c.Value = values(i)
                ' Fill and font depend only on the column: values in B (i Mod 5 = 0) get the first
                ' fill and a white bold font, and values in F get a bold black font.
                c.Interior.Color = {&H294549, &HD9D9D9, &HFFFFFF, &HD9D9D9, &HFFFFFF}(i Mod 5)
                c.Font.Color = If(i Mod 5 = 0, &HFFFFFF, 0)
                c.Font.Bold = (i Mod 5 = 0 OrElse i Mod 5 = 4)
            Next
            Assert.Equal({True, True}, t.Grade())
            ' Freezing panes on top of the split turns the first mark wrong.
            t.App.ActiveWindow.FreezePanes = True
            Assert.Equal({False, True}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q1_17()
        Using t As New TaskRun("Q1_17")
            Dim ws = t.Sheets("年間", "1Q")
            ' The four quarters are added out of order, and the mark still grades the sum as
            ' right.
            TaskRun.Fill(ws(0), "C3", "='2Q'!G7+'1Q'!G7+'4Q'!G7+'3Q'!G7", "B3", "年間売上")
            Assert.Equal({True, True}, t.Grade())
            ' A comment on A1 of 1Q turns the first mark wrong.
            ws(1).Range("A1").AddComment("田中:確認")
            Assert.Equal({False, True}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q1_18()
        Using t As New TaskRun("Q1_18")
            Dim ws = t.Sheets("売上表", "商品一覧")(0)
            ' xlCellValue with xlGreater and "=15000" highlights cells of I4:I213 above 15000 with
            ' the given font and fill colors.
            Dim fd As Excel.FormatCondition = ws.Range("I4:I213").FormatConditions.Add(Excel.XlFormatConditionType.xlCellValue, Excel.XlFormatConditionOperator.xlGreater, "=15000")
            fd.Font.Color = &H659C
            fd.Interior.Color = &H9CEBFF
            ' This second condition matches on the text 30 within C4:C213.
            fd = ws.Range("C4:C213").FormatConditions.Add(Excel.XlFormatConditionType.xlTextString)
            fd.Text = "30"
            fd.Interior.Color = &HCEC7FF
            ws.Range("E1").Value = "※商品一覧表"
            ' An empty address with SubAddress 商品一覧!A1 makes the link jump to a place inside the
            ' workbook.
            ws.Range("E1").Hyperlinks.Add(ws.Range("E1"), "", "商品一覧!A1")
            Assert.Equal({True, True}, t.Grade())
            ' A third condition on C214, below both ranges, turns the first mark wrong.
            ws.Range("C214").FormatConditions.Add(Excel.XlFormatConditionType.xlExpression, Nothing, "=TRUE")
            Assert.Equal({False, True}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q1_19()
        Dim pic = "<xdr:pic><xdr:blipFill><a:blip><a:extLst><a:ext><a14:imgProps><a14:imgLayer><a14:imgEffect><a14:saturation sat=""200000""/></a14:imgEffect><a14:imgEffect><a14:colorTemperature colorTemp=""5300""/></a14:imgEffect></a14:imgLayer></a14:imgProps></a:ext></a:extLst></a:blip></xdr:blipFill></xdr:pic>"
        Using t As New TaskRun("Q1_19", New Dictionary(Of String, String) From {{"xl/drawings/drawing1.xml", TaskRun.Part(pic)}})
            Dim ws = t.Sheets("販売数")(0)
            TaskRun.Fill(ws, "G4", "=MAX(D4:D34)", "F4", "最高販売数")
            Assert.Equal({True, True}, t.Grade())
            ' A MIN formula in G5, a cell the task leaves empty, turns the first mark wrong.
            ws.Range("G5").Formula = "=MIN(D4:D34)"
            Assert.Equal({False, True}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q1_20()
        Using t As New TaskRun("Q1_20")
            Dim ws = t.Sheets("売上")(0)
            Dim db As Excel.Databar = ws.Range("I3:I8").FormatConditions.AddDatabar()
            ' The bar's shortest end is set at 2,000,000 and its longest at 5,000,000.
            db.MinPoint.Value = 2000000
            db.MaxPoint.Value = 5000000
            db.BarColor.ColorIndex = 50
            db.BarColor.Color = &H84C363
            For Each n In {"広島", "大阪", "東京", "福岡", "北海道", "名古屋"}
                ' All six names point at the same cell, A1 of 売上.
                t.App.ActiveWorkbook.Names.Add(n, "=売上!$A$1")
            Next
            Assert.Equal({True, True}, t.Grade())
            ' Changing only the max point's type to percent, with its value still 5,000,000, turns
            ' the first mark wrong.
            db.MaxPoint.Type = Excel.XlConditionValueTypes.xlConditionValuePercent
            Assert.Equal({False, True}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q1_21()
        Using t As New TaskRun("Q1_21")
            Dim ws = t.Sheets("年間")(0)
            For r = 6 To 10
                ' C$3 fixes the row, so each D cell divides its own C value by C3; for r = 7 this
                ' is =C7/C$3.
                ws.Range("D" & r).Formula = "=C" & r & "/C$3"
            Next
            ' '1Q:4Q'!B7 is a 3-D reference, so C6 sums B7 over every sheet from 1Q through 4Q.
            TaskRun.Fill(ws, "D5", "構成比", "C6", "=SUM('1Q:4Q'!B7)")
            Dim style = t.App.ActiveWorkbook.Styles.Add("タイトル")
            style.Font.Color = 5395100
            style.Font.Name = "HGPｺﾞｼｯｸE"
            Assert.Equal({True, True}, t.Grade())
            ' A total in D11 below the ratios turns the first mark wrong.
            ws.Range("D11").Formula = "=SUM(D6:D10)"
            Assert.Equal({False, True}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q1_22()
        Using t As New TaskRun("Q1_22")
            Dim csv = IO.Path.Combine(t.Quest.StudyCurrentFolderPath, "1-22.csv")
            t.Sheets("商品一覧")(0).Range("C19").AddComment("田中:" & vbLf & "目玉商品")
            ' Byte(16499) gives a 16,500-byte file, which grades right; 16,000 bytes turns the
            ' first mark wrong, so that mark judges the CSV by its size.
            IO.File.WriteAllBytes(csv, New Byte(16499) {})
            Assert.Equal({True, True}, t.Grade())
            IO.File.WriteAllBytes(csv, New Byte(15999) {})
            Assert.Equal({False, True}, t.Grade())
            IO.File.Delete(csv)
        End Using
    End Sub

    <Fact>
    Public Sub Q1_23()
        Using t As New TaskRun("Q1_23")
            Dim ws = t.Sheets("売上実績")(0)
            t.App.ActiveWorkbook.Names.Add("山辺", "=売上実績!$C$13:$F$13")
            ws.Columns("A").Hidden = True
            ws.Columns("H:I").Hidden = True
            Assert.Equal({True, True}, t.Grade())
            ws.Columns("J").Hidden = True
            Assert.Equal({True, False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q1_24()
        Using t As New TaskRun("Q1_24")
            Dim ws = t.Sheets("1Q", "年間")
            ws(1).Activate()
            ' The zoom and page layout view are set on 年間 before the view named 縮小表示 is saved.
            t.App.ActiveWindow.Zoom = 75
            t.App.ActiveWindow.View = Excel.XlWindowView.xlPageLayoutView
            Dim book = t.App.ActiveWorkbook
            book.CustomViews.Add("縮小表示")
            ws(0).Activate()
            Assert.Equal({True}, t.Grade())
            ' Grading leaves 1Q as the active sheet.
            Assert.Equal("1Q", book.ActiveSheet.Name)
            ws(1).Activate()
            t.App.ActiveWindow.Zoom = 100
            ' Saving the same view name again at zoom 100 turns the mark wrong.
            book.CustomViews.Add("縮小表示")
            Assert.Equal({False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q1_25()
        Using t As New TaskRun("Q1_25")
            Dim ws = t.Sheets("キャンペーン")(0)
            Dim arr = {"福岡", "広島", "大阪", "名古屋", "東京", "北海道"}
            For r = 0 To 5
                ws.Cells(r + 4, 1).Value = arr(r)
                ' The number format goes on the text cells of column A, while column B gets the
                ' date value with its shown text 2011/4/10.
                ws.Cells(r + 4, 1).NumberFormat = "#,##0;[赤]-#,##0"
                ws.Cells(r + 4, 2).Value = #4/10/2011#
                ws.Cells(r + 4, 2).Text = "2011/4/10"
            Next
            ws.Range("B4:B9").Font.Bold = True
            TaskRun.Fill(ws, "A3", "地区", "B3", "日程")
            Assert.Equal({True, True}, t.Grade())
            ' Unbolding only B7 turns the second mark wrong, so that mark checks every cell of
            ' B4:B9.
            ws.Range("B7").Font.Bold = False
            Assert.Equal({True, False}, t.Grade())
        End Using
    End Sub
End Class
