Imports Excel = Microsoft.Office.Interop.Excel

''' <summary>Exam 3: each task grades right work as right and one mistake as wrong.</summary>
Public Class Exam3Tests

    <Fact>
    Public Sub Q3_01()
        ' The Using block disposes the TaskRun when the test ends, even if an Assert throws. Like
        ' every test here, it builds a state that grades fully right, then makes one change that
        ' flips only one graded point to False.
        Using t As New TaskRun("Q3_01")
            Dim group = t.Sheets("売上")(0).Range("G4:G11").SparklineGroups.Add(Excel.XlSparkType.xlSparkColumn, "B4:E11")
            group.Axes.Vertical.MinScaleType = Excel.XlSparkScale.xlSparkScaleCustom
            group.Axes.Vertical.CustomMinScaleValue = 0
            Assert.Equal({True}, t.Grade())
            ' Making the horizontal axis visible is the one deviation. This task grades a single
            ' point, so both result arrays have one element.
            group.Axes.Horizontal.Axis.Visible = True
            Assert.Equal({False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q3_02()
        Using t As New TaskRun("Q3_02")
            Dim ws = t.Sheets("11月", "10月")
            Dim widths = {35.25, 104.25, 75.75, 75.75, 99, 90}
            For c = 1 To 6
                ' Columns are 1-based but the array is 0-based, so column c takes widths(c - 1): c
                ' = 1 gives 35.25 for column A, and c = 6 gives 90 for column F.
                ws(0).Columns(c).Width = widths(c - 1)
            Next
            ' The arguments follow an address-then-value pattern, so each cell name is followed by
            ' the value it receives.
            TaskRun.Fill(ws(0), "A1", "海外航空券優待価格表（11月分）", "C3", "標準価格", "E5", "0", "F6", "0", "E11", "0", "F12", "0", "E1", "11月1日現在", "F1", "95|1$ = 95.00円")
            ws(0).Range("A3:F3").Interior.Color = 7640481
            ' Step 2 visits rows 4, 6, 8, 10 and 12, so only every other data row is shaded.
            For r = 4 To 12 Step 2
                ws(0).Range("A" & r & ":F" & r).Interior.Color = 14936812
            Next
            ws(0).Range("A3:F13").Borders.LineStyle = Excel.XlLineStyle.xlContinuous
            ws(0).Range("A3:F3").Font.Bold = True
            ws(0).Range("A3:F3").Font.Size = 10
            ws(0).Range("A3:F3").Font.Color = 16777215
            ' The header goes on ws(1), the second sheet named in the call. The double border
            ' added later touches only ws(0), so only the first graded point turns False.
            Dim ps = ws(1).PageSetup
            ps.LeftHeader = "FOM出版" : ps.CenterHeader = "&P" : ps.RightHeader = "&D"
            Assert.Equal({True, True}, t.Grade())
            ws(0).Range("A13").Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlDouble
            Assert.Equal({False, True}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q3_03()
        Const key = "Software\Microsoft\Office\14.0\Common\FixedFormat"
        Using t As New TaskRun("Q3_03")
            Dim xps = IO.Path.Combine(t.Quest.StudyCurrentFolderPath, "観測記録.xps")
            Dim db As Excel.Databar = t.Sheets("平成22年")(0).Range("F4:F15").FormatConditions.AddDatabar()
            db.BarColor.ColorIndex = 33
            db.BarColor.Color = 15698432
            ' The key is created under the current user's hive. Deleting it further down is the
            ' deviation that flips the second point.
            Microsoft.Win32.Registry.CurrentUser.CreateSubKey(key).SetValue("ViewFixedFormat", 0)
            ' New Byte(158000) declares an upper bound, not a length, so the file is 158001 zero
            ' bytes.
            IO.File.WriteAllBytes(xps, New Byte(158000) {})
            Assert.Equal({True, True}, t.Grade())
            Microsoft.Win32.Registry.CurrentUser.DeleteSubKey(key)
            Assert.Equal({True, False}, t.Grade())
            ' The file is removed so it does not stay in the study folder after the test.
            IO.File.Delete(xps)
        End Using
    End Sub

    <Fact>
    Public Sub Q3_04()
        Using t As New TaskRun("Q3_04")
            Dim ws = t.Sheets("Sheet1")(0)
            ' Both names are workbook-level, so the COUNTIFS formula in C2 can use them as
            ' criteria by name.
            t.App.ActiveWorkbook.Names.Add("希望職種", "=Sheet1!$A$2")
            t.App.ActiveWorkbook.Names.Add("希望形態", "=Sheet1!$B$2")
            ws.Range("C2").Formula = "=COUNTIFS(D5:D21,希望形態,B5:B21,希望職種)"
            Assert.Equal({True, True}, t.Grade())
            ' A second formula in C3 with only one criterion pair is the deviation. The first
            ' point stays True.
            ws.Range("C3").Formula = "=COUNTIFS(D5:D21,希望形態)"
            Assert.Equal({True, False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q3_05()
        Using t As New TaskRun("Q3_05")
            Dim ws = t.Sheets("入金")(0)
            ws.Range("A5:J36").Borders.LineStyle = Excel.XlLineStyle.xlContinuous
            ' J10 uses the $H10 / $I10 form. Writing J9 below with plain H9 / I9 references flips
            ' only the second point.
            TaskRun.Fill(ws, "A5", "月日", "J5", "入金確認", "A36", "40574|1月31日", "I36", "219600|219,600", "J10", "=IF($H10=$I10,""処理済"",""未処理"")")
            Assert.Equal({True, True}, t.Grade())
            ws.Range("J9").Formula = "=IF(H9=I9,""処理済"",""未処理"")"
            Assert.Equal({True, False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q3_06()
        Using t As New TaskRun("Q3_06")
            Dim ws = t.Sheets("10月", "11月")
            For i = 0 To 1
                ws(i).Range("E1").Value = New Date(2010, 10 + i, 1)
                ws(i).Range("E1").Text = "2010年" & (10 + i) & "月1日現在"
                ws(i).Range("F3").Value = "優待価格（円）"
            Next
            Assert.Equal({True, True}, t.Grade())
            ' Replacing the second sheet's E1 with a text string flips only the second point.
            ws(1).Range("E1").Value = "2010/11/01"
            Assert.Equal({True, False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q3_07()
        Using t As New TaskRun("Q3_07")
            Dim ws = t.Sheets("講演会")(0)
            ws.Range("C11").Value = "山本恵子（京都和紙協会理事）"
            ws.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeRectangle, 0, 0, 9, 9)
            ' Two shapes are added, and only this rounded rectangle is changed afterwards. Turning
            ' it into a plain rectangle flips the second point.
            Dim box = ws.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeRoundedRectangle, 0, 0, 9, 9)
            Assert.Equal({True, True}, t.Grade())
            box.AutoShapeType = Microsoft.Office.Core.MsoAutoShapeType.msoShapeRectangle
            Assert.Equal({True, False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q3_08()
        Using t As New TaskRun("Q3_08")
            Dim ws = t.Sheets("物件")(0)
            ' The split yields nine headings, written to columns 1 through 9 via heads(c - 1).
            Dim heads = "番号,沿線,最寄駅,徒歩,種別,専有面積（㎡）,家賃,保証金,築年数".Split(","c)
            For c = 1 To 9
                ws.Cells(3, c).Value = heads(c - 1)
            Next
            ws.Range("A3:I3").Interior.Color = 7640481
            ws.Range("A3:I3").Font.Bold = True
            ws.Range("A4").Value = "1"
            ' Rows 1 to 3 repeat on every printed page, and the next two lines give the first page
            ' its own right header.
            ws.PageSetup.PrintTitleRows = "$1:$3"
            ws.PageSetup.DifferentFirstPageHeaderFooter = True
            ws.PageSetup.FirstPage.RightHeader.Text = "&D"
            Assert.Equal({True, True, True}, t.Grade())
            ' Centering a single heading cell flips only the first of the three points.
            ws.Range("E3").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Assert.Equal({False, True, True}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q3_09()
        ' The doubled quotes produce overlay val="0" in the XML string. The fragment is handed to
        ' TaskRun keyed by the chart part path.
        Dim chart = "<c:title><c:tx><c:rich><a:p><a:r><a:t>年間気温</a:t></a:r></a:p></c:rich></c:tx><c:layout/><c:overlay val=""0""/></c:title>"
        Using t As New TaskRun("Q3_09", New Dictionary(Of String, String) From {{"xl/charts/chart1.xml", TaskRun.Part(chart)}})
            ' The returned sheet array is discarded here.
            t.Sheets("気温")
            Dim sheet As Excel.Chart = t.App.ActiveWorkbook.Charts.Add()
            sheet.Name = "比較グラフ"
            sheet.HasTitle = True
            sheet.Legend.Position = Excel.XlLegendPosition.xlLegendPositionTop
            Assert.Equal({True, True}, t.Grade())
            ' Turning on the data table flips only the second point.
            sheet.HasDataTable = True
            Assert.Equal({True, False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q3_10()
        Using t As New TaskRun("Q3_10")
            ' ws is indexed in argument order, so ws(2) is 2010年度 and ws(1) is Sheet3.
            Dim ws = t.Sheets("Sheet2", "Sheet3", "2010年度", "2011年度")
            ws(2).Tab.ColorIndex = 55
            ws(2).Tab.ThemeColor = Excel.XlThemeColor.xlThemeColorAccent1
            ws(2).Range("A1:B2").Value = 1
            ws(3).Range("A1:B2").Value = 1
            Assert.Equal({True, True}, t.Grade())
            ' Writing into Sheet3 (index 1) is the deviation, and it flips only the second point.
            ws(1).Range("A1:A2").Value = "メモ"
            Assert.Equal({True, False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q3_11()
        Using t As New TaskRun("Q3_11")
            Dim ws = t.Sheets("入金")(0)
            ' The string is split on ";" into address=value pairs, and each pair is split on "=".
            ' For example, "F11=307,200" writes 307,200 to F11; the commas survive because only
            ' ";" and "=" are separators.
            For Each pair In "A6=1月3日;B7=月;C8=280;D9=326;E10=82;F11=307,200;G12=25,800;H13=129,600;I14=79,200;J15=処理済;A16=1月8日;B17=日;C18=62;D19=32;E20=133;F21=50,400;G22=18,600;H23=337,200;I24=69,600;J25=未処理;A26=1月20日;B27=金;C28=56;D29=78;E30=367;F31=69,600;G32=73,200;H33=159,600;I34=147,600;J35=処理済;A36=1月31日".Split(";"c)
                ws.Range(pair.Split("="c)(0)).Value = pair.Split("="c)(1)
            Next
            ' The print area covers columns A through H and ends at row 36, the last row filled
            ' above.
            ws.PageSetup.PrintArea = "$A$1:$H$36"
            Assert.Equal({True, True}, t.Grade())
            ' Clearing the print area flips only the second point.
            ws.PageSetup.PrintArea = Nothing
            Assert.Equal({True, False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q3_12()
        Using t As New TaskRun("Q3_12")
            Dim before = t.App.SheetsInNewWorkbook
            ' This checks the starting value of 3, so that setting 4 below is a real change that
            ' the grader sees.
            Assert.Equal(3, before)
            t.Sheets("案内")(0).Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeRectangle, 0, 0, 9, 9)
            t.App.SheetsInNewWorkbook = 4
            Assert.Equal({True, True}, t.Grade())
            ' Any count other than 4 is expected to fail, shown here with 5.
            t.App.SheetsInNewWorkbook = 5
            Assert.Equal({True, False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q3_13()
        Using t As New TaskRun("Q3_13")
            Dim ws = t.Sheets("入場")(0)
            TaskRun.Fill(ws, "G2", "大人入場料", "H2", "1200|1,200", "G3", "子供入場料", "H3", "600")
            ws.Range("G2:H3").Borders.LineStyle = Excel.XlLineStyle.xlContinuous
            ws.Range("G2:G3").Interior.Color = 14470546
            ' The doubled quotes make the condition formula ="未処理", so J6:J36 are formatted only
            ' where the cell equals that text.
            Dim fc As Excel.FormatCondition = ws.Range("J6:J36").FormatConditions.Add(Excel.XlFormatConditionType.xlCellValue, Excel.XlFormatConditionOperator.xlEqual, "=""未処理""")
            fc.Font.Bold = True
            fc.Font.Color = &HFF
            Assert.Equal({True, True}, t.Grade())
            ' A top border on I2 lies just outside G2:H3. It flips only the first point.
            ws.Range("I2").Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = Excel.XlLineStyle.xlContinuous
            Assert.Equal({False, True}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q3_14()
        Using t As New TaskRun("Q3_14")
            Dim chart = t.Sheets("観測記録")(0).Shapes.AddChart(-4111).Chart
            ' In SERIES the arguments are name cell, category range A4:A15, value range, and plot
            ' order. The two series plot columns B and F in order 1 and 2.
            chart.SeriesCollection.NewSeries().Formula = "=SERIES(観測記録!$B$3,観測記録!$A$4:$A$15,観測記録!$B$4:$B$15,1)"
            chart.SeriesCollection.NewSeries().Formula = "=SERIES(観測記録!$F$3,観測記録!$A$4:$A$15,観測記録!$F$4:$F$15,2)"
            Assert.Equal({True}, t.Grade())
            ' Adding a separate chart sheet alone makes the single point fail.
            t.App.ActiveWorkbook.Charts.Add()
            Assert.Equal({False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q3_15()
        Using t As New TaskRun("Q3_15")
            Dim ws = t.Sheets("入金")(0)
            ws.Columns("C:E").Hidden = True
            ' Order matters here: this unhides B:F, which undoes the hiding of C:E. The net result
            ' is that all of B through F are visible.
            ws.Columns("B:F").Hidden = False
            Dim win = t.App.ActiveWindow
            ' SplitColumn = 3 splits after column C, which creates pane 1 (A:C) and pane 2 (from D
            ' on).
            win.SplitColumn = 3
            win.Panes(1).VisibleRange = ws.Range("A1:C20")
            win.Panes(2).ScrollColumn = 6
            win.Panes(2).VisibleRange = ws.Range("F1:K20")
            Assert.Equal({True, True}, t.Grade())
            ' Scrolling the right pane to column 10 flips only the second point.
            win.Panes(2).ScrollColumn = 10
            Assert.Equal({True, False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q3_16()
        Using t As New TaskRun("Q3_16")
            Dim ws = t.Sheets("成績")(0)
            For Each a In {"I9", "I18"}
                ' vbLf puts a line break inside the comment text, so the author prefix sits on its
                ' own line.
                Dim note = ws.Range(a).AddComment("田中:" & vbLf & "平均以上")
                note.Author = "田中"
                note.Shape.Fill.BackColor.RGB = 13434879
            Next
            ws.Range("I18").Value = 0.113
            For i = 4 To 23
                ' IDs run from 1001 to 1020: i = 4 gives 1001 and i = 23 gives 1020.
                ws.Cells(i, 1).Value = 1001 + i - 4
            Next
            Assert.Equal({True, True}, t.Grade())
            ' Making the I18 comment permanently visible flips only the first point.
            ws.Range("I18").Comment.Visible = True
            Assert.Equal({False, True}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q3_17()
        Using t As New TaskRun("Q3_17")
            Dim ws = t.Sheets("路線")(0)
            ' The format appends a literal suffix to text values. B40 reset to plain "@" below
            ' flips the first point.
            ws.Range("B4:B59").NumberFormat = "@""線"""
            ws.Range("I1").NumberFormat = "yyyy/mm/dd""現在"""
            Assert.Equal({True, True}, t.Grade())
            ws.Range("B40").NumberFormat = "@"
            Assert.Equal({False, True}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q3_18()
        Using t As New TaskRun("Q3_18")
            Dim shapes = t.Sheets("写真")(0).Shapes
            ' The two False/True arguments embed the picture instead of linking it. The size is
            ' given in points, 156.45 by 120.75.
            Dim first = shapes.AddPicture("a.jpg", False, True, 0, 0, 156.45, 120.75)
            first.Rotation = 90
            Dim effects = shapes.AddPicture("b.jpg", False, True, 0, 0, 100, 100).Fill.PictureEffects
            effects.Insert(Microsoft.Office.Core.MsoPictureEffectType.msoEffectSharpenSoften)
            ' Insert returns the new effect, and its parameters are read by name. Contrast is +0.2
            ' and Brightness is -0.2.
            Dim bc = effects.Insert(Microsoft.Office.Core.MsoPictureEffectType.msoEffectBrightnessContrast).EffectParameters
            bc.Item("Contrast").Value = 0.2
            bc.Item("Brightness").Value = -0.2
            Assert.Equal({True, True}, t.Grade())
            ' Changing only the sign of Brightness flips the second point.
            bc.Item("Brightness").Value = 0.2
            Assert.Equal({True, False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q3_19()
        Using t As New TaskRun("Q3_19")
            Dim ws = t.Sheets("価格")(0)
            ws.Range("C4:C13").NumberFormat = "[$$-409]#,##0"
            ws.Range("E4:E13").NumberFormat = "$#,##0;-$#,##0"
            For i = 4 To 13
                ' $F$1 stays fixed while the row changes, so F4 gets =E4*$F$1 and F13 gets
                ' =E13*$F$1.
                ws.Range("F" & i).Formula = "=E" & i & "*$F$1"
            Next
            TaskRun.Fill(ws, "F3", "優待価格（円）", "E4", "=C4*(1-D4)")
            Assert.Equal({True, True}, t.Grade())
            ' Giving F13 a different format from the rest of the column flips the first point.
            ws.Range("F13").NumberFormat = "$#,##0"
            Assert.Equal({False, True}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q3_20()
        Using t As New TaskRun("Q3_20")
            Dim ws = t.Sheets("求人")(0)
            ws.Range("A3:F20").AutoFilter(2, "=営業")
            ' The filter is applied and then removed, so AutoFilterMode ends as False.
            ws.AutoFilterMode = False
            t.App.ActiveWorkbook.SaveAs(IO.Path.Combine(t.Quest.StudyCurrentFolderPath, "求人情報.xls"))
            Assert.Equal({True, True}, t.Grade())
            ' Saving again under the .xlsx name is the deviation, and it flips only the second
            ' point.
            t.App.ActiveWorkbook.SaveAs(IO.Path.Combine(t.Quest.StudyCurrentFolderPath, "求人情報.xlsx"))
            Assert.Equal({True, False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q3_21()
        Using t As New TaskRun("Q3_21")
            Dim ws = t.Sheets("物件")(0)
            ' This uses the same pair format as the 入金 task. Values such as "26.3 " keep their
            ' trailing space, because only ";" and "=" split the text.
            For Each pair In "A3=№;B4=中央線;C5=阿佐ヶ谷;D6=6;E7=中古マンション;F8=26.3 ;G9=150,000;H10=270,000;I11=9;A12=48;B13=中央線;C14=荻窪;D15=4;E16=中古マンション;F17=27.8 ;G18=87,000;H19=172,000;I20=4;A21=70;B22=中央線;C23=荻窪;D24=8;E25=新築マンション;F26=26.5 ;G27=165,000;H28=330,000;I29=0;A30=54;B31=中央線;C32=吉祥寺;D33=15;E34=中古マンション;F35=29.0 ;G36=90,000;H37=178,000;I38=5;A39=72;B40=中央線;C41=吉祥寺;D42=5;E43=新築マンション;F44=29.0 ;G45=104,000;H46=194,000;I47=7;A48=46;B49=中央線;C50=高円寺;D51=6;E52=中古マンション;F53=25.1 ;G54=115,000;H55=190,000;I56=0;A57=51;B58=中央線;C59=中野;D60=3;E61=中古マンション;F62=25.2 ;G63=145,000;H64=290,000;I65=5;A66=34;B67=日比谷線;C68=中目黒;D69=12;E70=中古マンション;F71=20.2 ;G72=135,000;H73=210,000;I74=8;A75=44;B76=日比谷線;C77=広尾;D78=10;E79=中古マンション;F80=23.2 ;G81=125,000;H82=290,000;I83=2;A84=81;B85=千代田線;C86=明治神宮前;D87=4;E88=中古マンション;F89=19.2 ;G90=95,000;H91=336,000;I92=0;A93=45;B94=山手線;C95=代々木;D96=5;E97=中古マンション;F98=24.2 ;G99=110,000;H100=190,000;I101=9;A102=1;B103=千代田線;C104=代々木公園;D105=7".Split(";"c)
                ws.Range(pair.Split("="c)(0)).Value = pair.Split("="c)(1)
            Next
            Dim ps = ws.PageSetup
            ' Once odd and even pages differ, LeftFooter applies to odd pages and EvenPage holds
            ' the even-page footers.
            ps.OddAndEvenPagesHeaderFooter = True
            ps.LeftFooter = "&P"
            ps.EvenPage.RightFooter.Text = "&P"
            Assert.Equal({True, True}, t.Grade())
            ' Adding an even-page left footer flips only the second point.
            ps.EvenPage.LeftFooter.Text = "&P"
            Assert.Equal({True, False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q3_22()
        Using t As New TaskRun("Q3_22")
            Dim ws = t.Sheets("2010年度", "2011年度")
            ' Sparklines with markers are added only to the first sheet, while the number format
            ' below goes to both sheets.
            ws(0).Range("G4:G11").SparklineGroups.Add(Excel.XlSparkType.xlSparkLine, "B4:E11").Points.Markers.Visible = True
            For Each sheet In ws
                sheet.Range("B4:F11").NumberFormat = "#,##0_ "
            Next
            Assert.Equal({True, True}, t.Grade())
            ' B12 lies outside B4:F11, so formatting it on the second sheet flips only the second
            ' point.
            ws(1).Range("B12").NumberFormat = "#,##0_ "
            Assert.Equal({True, False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q3_23()
        Using t As New TaskRun("Q3_23")
            Dim ws = t.Sheets("成績")(0)
            ws.Range("A18,A21:A22").Interior.Color = 14936812
            ' AVERAGE takes four separate three-row blocks, and MIN lists the F blocks starting
            ' from 16:18.
            TaskRun.Fill(ws, "A21", "平均", "A22", "最低", "B21", "=AVERAGE(B4:B6,B8:B10,B12:B14,B16:B18)", "B22", "=MIN(F16:F18,F4:F6,F8:F10,F12:F14)")
            Assert.Equal({True, True, True}, t.Grade())
            ' B4:B18 also covers rows 7, 11 and 15, which were excluded before. It flips only the
            ' second of the three points.
            ws.Range("B21").Formula = "=AVERAGE(B4:B18)"
            Assert.Equal({True, False, True}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q3_24()
        Using t As New TaskRun("Q3_24")
            Dim ws = t.Sheets("10月", "11月")
            For Each sheet In ws
                For i = 4 To 13
                    ' Row i gets number i - 3 and label 都市i, so rows 4 to 13 hold 1 to 10.
                    sheet.Range("A" & i).Value = i - 3
                    sheet.Range("B" & i).Value = "都市" & i
                Next
            Next
            TaskRun.Fill(ws(1), "A1", "海外航空券優待価格表（11月分）", "E1", "11月1日現在", "F1", "95|1$ = 95.00円")
            Dim head = ws(1).Range("B3:C3")
            head.HorizontalAlignment = Excel.Constants.xlCenter
            head.Font.Color = 16777215 : head.Font.Size = 10 : head.Font.Bold = True
            ' Each pair is an Object array of a range and a color, so the calls on pair(0) are
            ' late-bound.
            For Each pair In {New Object() {head, 7640481}, New Object() {ws(1).Range("B4:C4,B6:C6,B8:C8,B10:C10,B12:C12"), 14936812}}
                pair(0).Interior.Color = pair(1) : pair(0).Interior.Pattern = Excel.Constants.xlSolid : pair(0).Interior.PatternColor = pair(1)
            Next
            ws(1).Range("B3:C13").Borders.LineStyle = Excel.XlLineStyle.xlContinuous
            Dim widths = {35.25, 104.25, 75.75, 75.75}
            For c = 1 To 4
                ws(1).Columns(c).Width = widths(c - 1)
            Next
            ws(0).Activate()
            ' The first sheet is active when the new window opens, and the second sheet is then
            ' activated in it.
            t.App.ActiveWorkbook.NewWindow()
            ws(1).Activate()
            Dim w1 = t.App.Windows(1), w2 = t.App.Windows(2)
            ' The windows are stacked: w1 covers 0 to 200 and w2 starts at 201.
            w1.Top = 0 : w1.Height = 200 : w2.Top = 201
            Assert.Equal({True, True}, t.Grade())
            ' A double right border on C9 flips only the first point.
            ws(1).Range("C9").Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlDouble
            Assert.Equal({False, True}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q3_25()
        Using t As New TaskRun("Q3_25")
            Dim ws = t.Sheets("2010年度")(0)
            Dim group = ws.Range("G4:G11").SparklineGroups.Add(Excel.XlSparkType.xlSparkLine, "B4:E11")
            group.SeriesColor.Color = 6250335
            group.Points.Markers.Color.Color = 7798999
            group.Points.Markers.Visible = True
            ' Both margins are set in points on 2010年度.
            ws.PageSetup.HeaderMargin = 31.185
            ws.PageSetup.FooterMargin = 36.855
            Assert.Equal({True, True}, t.Grade())
            ' Changing only the line weight of the sparkline group flips the first point.
            group.LineWeight = 1.5
            Assert.Equal({False, True}, t.Grade())
        End Using
    End Sub
End Class
