Imports Excel = Microsoft.Office.Interop.Excel

''' <summary>Exam 5: each task grades right work as right and one mistake as wrong.</summary>
Public Class Exam5Tests

    <Fact>
    Public Sub Q5_01()
        Dim pic = "<xdr:pic><xdr:blipFill><a:blip><a:extLst><a:ext><a14:imgProps><a14:imgLayer><a14:imgEffect><a14:artisticPastelsSmooth/></a14:imgEffect></a14:imgLayer></a14:imgProps></a:ext></a:extLst></a:blip></xdr:blipFill></xdr:pic>"
        ' The value set here before the run, together with the two later assertions, shows that
        ' starting the run clears the clip search string to empty and disposing the run restores
        ' 花.
        clsOfficeQuest.SetClipSearchString("花")
        ' The dictionary supplies drawing XML for the part path, here a picture carrying an
        ' artistic image effect.
        Using t As New TaskRun("Q5_01", New Dictionary(Of String, String) From {{"xl/drawings/drawing1.xml", TaskRun.Part(pic)}})
            Assert.Equal("", clsOfficeQuest.GetClipSearchString())
            Dim ws = t.Sheets("案内")(0)
            Dim g1 = ws.Range("G1")
            ' A small rectangle is added at the sheet's top-left before the picture, so the
            ' picture is not the first shape on the sheet.
            ws.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeRectangle, 0, 0, 9, 9)
            ' The picture takes G1's exact position and size. Moving it 10 points down later fails
            ' the first check.
            Dim clip = ws.Shapes.AddPicture("葉.wmf", False, True, g1.Left, g1.Top, g1.Width, g1.Height)
            clsOfficeQuest.SetClipSearchString("葉")
            Assert.Equal({True, True}, t.Grade())
            clip.Top += 10
            Assert.Equal({False, True}, t.Grade())
        End Using
        ' Once the run is disposed, the search string set before it is back.
        Assert.Equal("花", clsOfficeQuest.GetClipSearchString())
    End Sub

    <Fact>
    Public Sub Q5_02()
        Using t As New TaskRun("Q5_02")
            Dim ws = t.Sheets("成績")(0)
            For c = 3 To 5
                ' Columns 3 to 5 each get a dynamic filter with criterion 33. Adding a plain ">50"
                ' filter on column 6 fails the first check.
                ws.Range("A3:F40").AutoFilter(c, 33, Excel.XlAutoFilterOperator.xlFilterDynamic)
            Next
            t.App.ActiveWorkbook.Styles.Add("見出し 1").Font.Color = 15773696
            Assert.Equal({True, True}, t.Grade())
            ws.Range("A3:F40").AutoFilter(6, ">50")
            Assert.Equal({False, True}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q5_03()
        Using t As New TaskRun("Q5_03")
            Dim ws = t.Sheets("料金", "割引")
            ' $B$3 stays fixed, C$6 keeps row 6 and $B7 keeps column B, so C7 adds the fixed cell,
            ' its column header and its row header.
            ws(0).Range("C7").Formula = "=$B$3+C$6+$B7"
            ws(0).Activate()
            ' The gridline colour is set while 料金 is active and 割引 is then activated. Setting the
            ' same colour again while 割引 is active is the mistake for the second check.
            t.App.ActiveWindow.GridlineColor = &H800000
            ws(1).Activate()
            ' The application's standard font size is expected to be 11 before grading.
            Assert.Equal(11, t.App.StandardFontSize)
            Assert.Equal({True, True}, t.Grade())
            Assert.Same(ws(1), t.App.ActiveWorkbook.ActiveSheet)
            t.App.ActiveWindow.GridlineColor = &H800000
            Assert.Equal({True, False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q5_04()
        Using t As New TaskRun("Q5_04")
            Dim ws = t.Sheets("工程")(0)
            Dim i10 = ws.Range("I10"), i16 = ws.Range("I16")
            ' The shape starts 1 point below I10's top and 5 points right of its left edge. With
            ' height = I16.Top − I10.Top + 2, it ends 3 points below I16's top.
            Dim arrow = ws.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeRectangle, i10.Left + 5, i10.Top + 1, 10, i16.Top - i10.Top + 2)
            ' The shape is a rectangle that carries the connector name, and the first check passes
            ' with it together with the arrowheads, dash and weight set below.
            arrow.Name = "Straight Arrow Connector 21"
            arrow.Line.BeginArrowheadStyle = Microsoft.Office.Core.MsoArrowheadStyle.msoArrowheadOpen
            arrow.Line.EndArrowheadStyle = Microsoft.Office.Core.MsoArrowheadStyle.msoArrowheadOpen
            arrow.Line.DashStyle = Microsoft.Office.Core.MsoLineDashStyle.msoLineDash
            arrow.Line.Weight = 3
            For Each label In {"A", "B", "C", "D", "E"}
                ' Shapes A to D are 50 by 50 and E is 70.5 by 70.5. Giving A a width of 70.5 later
                ' fails the second check.
                Dim drop = ws.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeRectangle, 0, 0, If(label = "E", 70.5, 50), If(label = "E", 70.5, 50))
                drop.Name = "涙形 " & label
                drop.TextFrame2.TextRange.Text = label
            Next
            Assert.Equal({True, True}, t.Grade())
            ws.Shapes.Item("涙形 A").Width = 70.5
            Assert.Equal({True, False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q5_05()
        Using t As New TaskRun("Q5_05")
            Dim ws = t.Sheets("試験結果")(0)
            ws.Range("A3:O3").Value = "見出し"
            ws.Columns("E:G").Hidden = True
            ws.Range("A3:O43").AutoFilter(8, ">=200")
            Dim book = t.App.ActiveWorkbook
            ' The custom view is saved while columns E:G are hidden and the filter is on,
            ' including both print and row/column settings. The sheet is then reset, so only the
            ' saved view keeps that state.
            book.CustomViews.Add("データの抽出", True, True)
            ws.Columns("E:G").Hidden = False
            ws.AutoFilterMode = False
            Assert.Equal({True, True, True}, t.Grade())
            ' Grading leaves column E visible, so checking the custom view does not apply it to
            ' the sheet.
            Assert.False(ws.Columns("E").Hidden)
            ' Saving the view again under the same name without row/column settings fails the
            ' third check.
            book.CustomViews.Add("データの抽出", True, False)
            Assert.Equal({True, True, False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q5_06()
        Using t As New TaskRun("Q5_06")
            ' AddChart is called without a chart type, so the application's default type is used.
            Dim series As Excel.Series = t.Sheets("Sheet1")(0).Shapes.AddChart().Chart.SeriesCollection.NewSeries()
            series.Formula = "=SERIES(,Sheet1!$B$4:$B$17,Sheet1!$G$4:$G$17,1)"
            Dim labels As Excel.DataLabels = series.DataLabels
            labels.ShowPercentage = True
            ' The percentage format is set through both the invariant and the local property with
            ' the same text.
            labels.NumberFormat = "0.0%"
            labels.NumberFormatLocal = "0.0%"
            Assert.Equal({True, True}, t.Grade())
            ' Showing values alongside the percentages fails the second check.
            labels.ShowValue = True
            Assert.Equal({True, False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q5_07()
        Using t As New TaskRun("Q5_07")
            Dim ws = t.Sheets("成績")(0)
            Dim icons As Excel.IconSetCondition = ws.Range("H4:H43").FormatConditions.AddIconSetCondition()
            icons.IconSet.ID = Excel.XlIconSet.xl4CRV
            For i = 2 To 4
                ' (i − 1) × 25 gives thresholds 25, 50 and 75 for criteria 2 to 4. Changing
                ' criterion 3 to 60 later fails the first check.
                icons.IconCriteria(i).Value = (i - 1) * 25
            Next
            For i = 4 To 43
                ' I4:I43 show F when E or F in the same row is below 40, and empty text otherwise.
                ' For example, E10 = 39 gives F in I10.
                ws.Range("I" & i).Formula = "=IF(OR($E" & i & "<40,$F" & i & "<40),""F"","""")"
            Next
            TaskRun.Fill(ws, "I3", "理系評価", "H4", "=SUM(C4:G4)")
            Assert.Equal({True, True}, t.Grade())
            icons.IconCriteria(3).Value = 60
            Assert.Equal({False, True}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q5_08()
        Using t As New TaskRun("Q5_08")
            Dim ws = t.Sheets("注文")(0)
            Dim note = ws.Range("A28").AddComment("田中:" & vbLf & "納品希望日は、注文日から5日後以降にしてください。")
            ' The author is set explicitly to match the comment prefix. Changing it to another
            ' name later fails only the first check.
            note.Author = "田中"
            ' The test expects Close to put this display setting back to indicator only.
            t.App.DisplayCommentIndicator = Excel.XlCommentDisplayMode.xlCommentAndIndicator
            Dim items = {"電子レンジAD", "電子レンジHJ", "電子レンジZY", "オーブンレンジAR", "オーブンレンジRR"}
            For i = 0 To 4
                ' Each pass fills one row from 9 to 13, with the item in column H and the category
                ' レンジ in column I.
                TaskRun.Fill(ws, "H" & (9 + i), items(i), "I" & (9 + i), "レンジ")
            Next
            Assert.Equal({True, True, True}, t.Grade())
            note.Author = "佐藤"
            Assert.Equal({False, True, True}, t.Grade())
            t.Quest.Close()
            Assert.Equal(Excel.XlCommentDisplayMode.xlCommentIndicatorOnly, t.App.DisplayCommentIndicator)
        End Using
    End Sub

    <Fact>
    Public Sub Q5_09()
        Using t As New TaskRun("Q5_09")
            Dim ws = t.Sheets("価格")(0)
            For i = 4 To 22
                ' Each F cell adds 5% to the E value of its row; for example, E = 10,000 gives
                ' 10,500.
                ws.Range("F" & i).Formula = "=$E" & i & "+$E" & i & "*5%"
            Next
            ws.Range("G22").Formula = "=E22-D22"
            ' The relative $H4 follows each cell of I4:I22, so I10 is compared with H10.
            Dim fc As Excel.FormatCondition = ws.Range("I4:I22").FormatConditions.Add(Excel.XlFormatConditionType.xlCellValue, Excel.XlFormatConditionOperator.xlLess, "=$H4")
            fc.Font.Color = 255
            Dim texts = "型番;食器洗浄乾燥機CR;食器乾燥器;13,500;15,800;;3,900;60;56;1012;電子レンジAD;レンジ;20,500;28,000;;3,000;30;53;1040;炊飯ジャーPS".Split(";"c)
            For i = 0 To texts.Length - 1
                ' Entries where i Mod 9 = 5 are the empty ones, and they map to column F, so
                ' skipping them keeps the formulas in F8 and F17. Other entries go to row i+3 and
                ' column (i Mod 9)+1; for example, i = 9 lands in A12.
                If i Mod 9 <> 5 Then ws.Cells(i + 3, i Mod 9 + 1).Value = texts(i)
            Next
            Assert.Equal({True, True, True}, t.Grade())
            ' The same rule added on J4:J22 as well fails the second check.
            ws.Range("J4:J22").FormatConditions.Add(Excel.XlFormatConditionType.xlCellValue, Excel.XlFormatConditionOperator.xlLess, "=$H4")
            Assert.Equal({True, False, True}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q5_10()
        Using t As New TaskRun("Q5_10")
            Dim ws = t.Sheets("成績", "メモ")
            ws(0).Range("C1:E1").Merge()
            ' Centre across selection centres F3:G3 without merging. Applying it to H3 too fails
            ' the second check.
            ws(0).Range("F3:G3").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenterAcrossSelection
            Dim above As Excel.AboveAverage = ws(0).Range("C4:C43").FormatConditions.AddAboveAverage()
            above.Interior.Color = 13551615
            above.Font.Color = 393372
            ' 成績 is formatted first, and メモ is the active sheet when grading runs and stays active
            ' afterwards.
            ws(1).Activate()
            Assert.Equal({True, True, True}, t.Grade())
            Assert.Same(ws(1), t.App.ActiveWorkbook.ActiveSheet)
            ws(0).Range("H3").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenterAcrossSelection
            Assert.Equal({True, False, True}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q5_11()
        Using t As New TaskRun("Q5_11")
            Dim mine = t.Sheets("1～3月号")(0)
            mine.Range("F3").Value = "1月号"
            ' A second workbook is opened from the study work folder. year.Sheets(2) later refers
            ' to that workbook's second sheet.
            Dim year = t.App.Workbooks.Open(IO.Path.Combine(t.Quest.StudyWorkFolderPath, "年間.xlsx"))
            ' Index 0 of the requested pair is 集計, so 7～9月号 goes into its F3.
            TaskRun.Fill(t.Sheets("集計", "1～3月号")(0), "F3", "7～9月号")
            TaskRun.Fill(year.Sheets(2), "F3", "1月号")
            Dim w1 = t.App.Windows(1), w2 = t.App.Windows(2)
            ' The windows are stacked, with the second window starting one point below the first
            ' window's 200-point height. Moving the second window to left 30 fails the first
            ' check.
            w1.Top = 0 : w1.Height = 200 : w2.Top = 201
            Assert.Equal({True, True}, t.Grade())
            w2.Left = 30
            Assert.Equal({False, True}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q5_12()
        Using t As New TaskRun("Q5_12")
            Dim ws = t.Sheets("Sheet1")(0)
            ' H21 sums H5:H16 only on rows where column B is 家具.
            TaskRun.Fill(ws, "H21", "=SUMIFS(H5:H16,B5:B16,""家具"")", "G21", "家具合計")
            Dim names = t.App.ActiveWorkbook.Names
            names.Add("営業リスト", "=Sheet1!$A$22:$B$26")
            ' The name _xlfn.SUMIFS refers to #NAME? and is marked as a function. Changing its
            ' macro type to 3 later fails the second check.
            Dim hidden = names.Add("_xlfn.SUMIFS", "=#NAME?")
            hidden.MacroType = Excel.XlXLMMacroType.xlFunction
            Assert.Equal({True, True}, t.Grade())
            hidden.MacroType = CType(3, Excel.XlXLMMacroType)
            Assert.Equal({True, False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q5_13()
        Using t As New TaskRun("Q5_13")
            Dim effects = t.Sheets("商品")(0).Shapes.AddPicture("a.jpg", False, True, 0, 0, 90, 90).Fill.PictureEffects
            effects.Insert(Microsoft.Office.Core.MsoPictureEffectType.msoEffectBrightnessContrast)
            ' The sharpen amount 0.5 passes, and 0.25 fails the first check.
            Dim sharpen = effects.Insert(Microsoft.Office.Core.MsoPictureEffectType.msoEffectSharpenSoften).EffectParameters.Item("SharpenSoften")
            sharpen.Value = 0.5
            ' The hyperlink style is created and given no underline plus a font colour, which the
            ' second check accepts.
            Dim link = t.App.ActiveWorkbook.Styles.Add("ハイパーリンク")
            link.Font.Underline = Excel.Constants.xlNone
            link.Font.Color = 15773696
            Assert.Equal({True, True}, t.Grade())
            sharpen.Value = 0.25
            Assert.Equal({False, True}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q5_14()
        Using t As New TaskRun("Q5_14")
            Dim ws = t.Sheets("料金")(0)
            Dim styles = t.App.ActiveWorkbook.Styles
            ' Both named styles are added before they are assigned: the first goes to header row
            ' A8:E8 and the second to the rows A9:E11 below.
            styles.Add("アクセント 1")
            styles.Add("20% - アクセント 1")
            ws.Range("A8:E8").Style = "アクセント 1"
            ws.Range("A9:E11").Style = "20% - アクセント 1"
            Dim table = "レンタルスペース;朝（9：00～12：00）;昼（13：00～17：00）;夜（18：00～21：00）;時間延長料金（30分あたり）;大広間;3800|¥3,800;5300|¥5,300;4300|¥4,300;750|¥750;中広間;3100|¥3,100;4300|¥4,300;3500|¥3,500;600|¥600;小広間;2400|¥2,400;3300|¥3,300;2700|¥2,700;500|¥500".Split(";"c)
            For i = 0 To table.Length - 1
                ' Column i Mod 5 + 1 and row i \ 5 + 8 spread the 20 values over A8:E11. For
                ' example, i = 0 goes to A8, i = 7 to C9 and i = 19 to E11.
                TaskRun.Fill(ws, clsExcelQuest.GetRangeString(i Mod 5 + 1, i \ 5 + 8), table(i))
            Next
            Assert.Equal({True, True}, t.Grade())
            ' Applying the header style to A12, below the table, fails the first check.
            ws.Range("A12").Style = "アクセント 1"
            Assert.Equal({False, True}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q5_15()
        Using t As New TaskRun("Q5_15")
            Dim ws = t.Sheets("売上")(0)
            t.App.ActiveWindow.View = Excel.XlWindowView.xlPageBreakPreview
            ' The break before F1 puts columns A:E on one page and F onward on the next. Setting a
            ' print area afterwards fails the first check.
            ws.VPageBreaks.Add(ws.Range("F1"))
            Assert.Equal({True, True}, t.Grade())
            ws.PageSetup.PrintArea = "$A$1:$J$40"
            Assert.Equal({False, True}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q5_16()
        Using t As New TaskRun("Q5_16")
            ' One 100% stacked column sparkline per row of C4:H17 goes into J4:J17. Changing the
            ' type to plain columns fails the single check.
            Dim group = t.Sheets("売上")(0).Range("J4:J17").SparklineGroups.Add(Excel.XlSparkType.xlSparkColumnStacked100, "C4:H17")
            Assert.Equal({True}, t.Grade())
            group.Type = Excel.XlSparkType.xlSparkColumn
            Assert.Equal({False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q5_17()
        Using t As New TaskRun("Q5_17")
            Dim ws = t.Sheets("会員", "集計")
            Dim win = t.App.ActiveWindow
            ' The window splits below row 13. The upper pane shows A1:J13 and the lower pane is
            ' scrolled to start at row 24.
            win.SplitRow = 13
            win.Panes(1).VisibleRange = ws(0).Range("A1:J13")
            win.Panes(2).ScrollRow = 24
            ws(1).Activate()
            t.App.DisplayFullScreen = True
            Assert.Equal({True, True}, t.Grade())
            ws(0).Activate()
            ' Freezing the split panes, after going back to 会員, fails the first check.
            win.FreezePanes = True
            Assert.Equal({False, True}, t.Grade())
            ' Closing the quest is expected to switch full-screen display back off.
            t.Quest.Close()
            Assert.False(t.App.DisplayFullScreen)
        End Using
    End Sub

    <Fact>
    Public Sub Q5_18()
        Using t As New TaskRun("Q5_18")
            Dim txt = IO.Path.Combine(t.Quest.StudyCurrentFolderPath, "年間売上.txt")
            Dim ws = t.Sheets("集計", "年間")(1)
            ws.Range("D3").Value = "1～3月号"
            ' The sub-address quotes the sheet name because it begins with a digit.
            ws.Range("D3").Hyperlinks.Add(ws.Range("D3"), "", "'1～3月号'!A1", "クリックでシート切り替え")
            ws.Range("E3").Hyperlinks.Add(ws.Range("E3"), "", "'4～6月号'!A1")
            ' New Byte(2749) has an upper bound of 2749, so the file is 2750 zero bytes. Because
            ' the 2801-byte file written next fails the second check while the content is still
            ' all zeros, that check depends on the file size.
            IO.File.WriteAllBytes(txt, New Byte(2749) {})
            Assert.Equal({True, True}, t.Grade())
            IO.File.WriteAllBytes(txt, New Byte(2800) {})
            Assert.Equal({True, False}, t.Grade())
            IO.File.Delete(txt)
        End Using
    End Sub

    <Fact>
    Public Sub Q5_19()
        Using t As New TaskRun("Q5_19")
            Dim chart = t.Sheets("個人分析")(0).Shapes.AddChart(Excel.XlChartType.xlRadarMarkers).Chart
            For r = 4 To 5
                ' For r = 4 the series takes its name from B4, categories from C3:G3, values from
                ' C4:G4 and plot order 1. For r = 5 it uses row 5 and order 2.
                chart.SeriesCollection.NewSeries().Formula = "=SERIES(個人分析!$B$" & r & ",個人分析!$C$3:$G$3,個人分析!$C$" & r & ":$G$" & r & "," & (r - 3) & ")"
            Next
            chart.Legend.Position = Excel.XlLegendPosition.xlLegendPositionTop
            Assert.Equal({True, True}, t.Grade())
            ' Letting the legend overlap the plot area fails the second check.
            chart.Legend.IncludeInLayout = False
            Assert.Equal({True, False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q5_20()
        Using t As New TaskRun("Q5_20")
            Dim ws = t.Sheets("前期", "後期", "年間")
            ' E11 divides E10 by H10, with E$10 keeping row 10 and $H$10 fully fixed, and E10 sums
            ' E5:E9.
            TaskRun.Fill(ws(0), "E11", "=E$10/$H$10", "E10", "=SUM(E5:E9)")
            ' The three-dimensional reference sums C5 across every sheet from 前期 through 後期.
            ' Pointing it at C6 later fails the second check.
            TaskRun.Fill(ws(2), "C5", "=SUM(前期:後期!C5)", "C4", "山田", "B5", "テント")
            Assert.Equal({True, True}, t.Grade())
            ws(2).Range("C5").Formula = "=SUM(前期:後期!C6)"
            Assert.Equal({True, False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q5_21()
        Using t As New TaskRun("Q5_21")
            Dim ws = t.Sheets("年間", "1～3月号", "4～6月号", "7～9月号", "10～12月号")
            Dim titles = "満腹・食べ歩き;パリの料理人;Fashion Travel;フィッシング&アウトドア;家さがし　House Report;コーディネイト・プロ;競馬情報　Horse Review;簡単クッキング・エプロン;少女コミック　るんるん;インテリア読本;クロスパズル XYZ;Mode Floral;少年コミック　ジャガード;La・ラ・La・ラ".Split(";"c)
            For i = 0 To 13
                For Each sheet In {ws(0), ws(1)}
                    ' Rows 4 to 17 on both 年間 and 1～3月号 get the numbers 1 to 14 in A and the
                    ' matching title in B.
                    TaskRun.Fill(sheet, "A" & (4 + i), CStr(i + 1), "B" & (4 + i), titles(i))
                Next
                ' G4:G17 link to column J of 10～12月号, and the sheet name is quoted because it
                ' begins with a digit.
                ws(0).Range("G" & (4 + i)).Formula = "='10～12月号'!J" & (4 + i)
            Next
            ws(1).Range("A4:C17").Interior.Color = 14610923
            ws(0).Range("G3").Value = "10～12月号"
            For i = 1 To 4
                ' Sheets 1 to 4 are hidden in the normal way, so only 年間 stays visible. Making
                ' 4～6月号 very hidden fails the third check, so that check tells the two hidden
                ' states apart.
                ws(i).Visible = Excel.XlSheetVisibility.xlSheetHidden
            Next
            Assert.Equal({True, True, True}, t.Grade())
            ws(2).Visible = Excel.XlSheetVisibility.xlSheetVeryHidden
            Assert.Equal({True, True, False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q5_22()
        Using t As New TaskRun("Q5_22")
            Dim ps = t.Sheets("案内")(0).PageSetup
            ' All four margins are 28.345 points.
            ps.TopMargin = 28.345 : ps.BottomMargin = 28.345 : ps.LeftMargin = 28.345 : ps.RightMargin = 28.345
            ps.PaperSize = Excel.XlPaperSize.xlPaperB5
            ps.Orientation = Excel.XlPageOrientation.xlLandscape
            ' With Zoom set to False, the FitToPages settings control scaling. Setting
            ' FitToPagesTall to 2 fails the second check.
            ps.Zoom = False
            Assert.Equal({True, True}, t.Grade())
            ps.FitToPagesTall = 2
            Assert.Equal({True, False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q5_23()
        ' The drawing XML supplies a picture with a duotone colour change and a soft round bevel,
        ' for the checks that read the drawing part.
        Dim part = "<xdr:pic><xdr:blipFill><a:blip><a:duotone><a:prstClr val=""black""/><a:schemeClr val=""tx2""><a:tint val=""45000""/><a:satMod val=""400000""/></a:schemeClr></a:duotone></a:blip></xdr:blipFill>" &
            "<xdr:spPr><a:scene3d><a:camera prst=""orthographicFront""/><a:lightRig rig=""threePt"" dir=""t""/></a:scene3d><a:sp3d><a:bevelT w=""152400"" h=""50800"" prst=""softRound""/></a:sp3d></xdr:spPr></xdr:pic>"
        Using t As New TaskRun("Q5_23", New Dictionary(Of String, String) From {{"xl/drawings/drawing1.xml", TaskRun.Part(part)}})
            Dim ws = t.Sheets("在庫")(0)
            Dim texts = "商品コード;テント・ユーティリィティ;10;テント;48,000;70;32;3;1008;マルチテント;10;寝袋;24,000;30;43;7;3005;合繊毛布;30;毛布;10,000;100;66;30;4003;携帯用テーブル(2人用);40;ファーニチャ;26,000;70".Split(";"c)
            For x = 0 To texts.Length - 1
                ' The 30 values go to row x+3 and column (x Mod 8)+1: x = 0 lands in A3, x = 8 in
                ' A11 and x = 29 in F32.
                ws.Cells(x + 3, x Mod 8 + 1).Value = texts(x)
            Next
            ws.Range("B33").Formula = "=COUNTA(B4:B32)"
            Assert.Equal({True, True, True}, t.Grade())
            ' COUNTA counts every non-empty cell while COUNT counts only numbers, and switching to
            ' COUNT fails the third check.
            ws.Range("B33").Formula = "=COUNT(B4:B32)"
            Assert.Equal({True, True, False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q5_24()
        Const key = "Software\Microsoft\Office\14.0\Common\FixedFormat"
        Using t As New TaskRun("Q5_24")
            Dim pdf = IO.Path.Combine(t.Quest.StudyCurrentFolderPath, "前年同期比.pdf")
            Dim group = t.Sheets("売上")(0).Range("J4:J17").SparklineGroups.Add(Excel.XlSparkType.xlSparkColumn, "C4:H17")
            group.SeriesColor.Color = 6438948
            group.Points.Negative.Color.Color = 13020235
            ' ViewFixedFormat under the current user key is set to 0 before grading, and the key
            ' is deleted at the end of the test.
            Microsoft.Win32.Registry.CurrentUser.CreateSubKey(key).SetValue("ViewFixedFormat", 0)
            ' The file is 57001 zero bytes and passes. The 62001-byte file written next fails the
            ' second check, so that check depends on size alone.
            IO.File.WriteAllBytes(pdf, New Byte(57000) {})
            Assert.Equal({True, True}, t.Grade())
            IO.File.WriteAllBytes(pdf, New Byte(62000) {})
            Assert.Equal({True, False}, t.Grade())
            IO.File.Delete(pdf)
            Microsoft.Win32.Registry.CurrentUser.DeleteSubKey(key)
        End Using
    End Sub

    <Fact>
    Public Sub Q5_25()
        Using t As New TaskRun("Q5_25")
            Dim ws = t.Sheets("料金")(0)
            Dim hours = {"1", "1.5", "2", "2.5", "3", "3.5", "4", "4.5", "5"}
            For x = 0 To 8
                ' The nine hours from 1 to 5 in steps of 0.5 go across row 3: x = 0 lands in B3
                ' and x = 8 in J3.
                ws.Cells(3, 2 + x).Value = hours(x)
            Next
            Dim head = ws.Range("B3:J3")
            ' The whole header B3:J3 gets the fill, white font and bold. Removing bold from J3
            ' alone fails the single check.
            head.Interior.Color = 13020235 : head.Font.Color = 16777215 : head.Font.Bold = True
            TaskRun.Fill(ws, "B4", "1800|¥1,800", "A3", "所要時間（時間）")
            Assert.Equal({True}, t.Grade())
            ws.Range("J3").Font.Bold = False
            Assert.Equal({False}, t.Grade())
        End Using
    End Sub
End Class
