Imports Excel = Microsoft.Office.Interop.Excel

''' <summary>Exam 2: each task grades right work as right and one mistake as wrong.</summary>
Public Class Exam2Tests

    <Fact>
    Public Sub Q2_01()
        Using t As New TaskRun("Q2_01")
            Dim ws = t.Sheets("売上")(0)
            For i = 4 To 34
                ' For i = 4 this writes =IFERROR(E4/D4,"判定不可"), so a division error shows that
                ' text instead of an error value.
                ws.Range("F" & i).Formula = "=IFERROR(E" & i & "/D" & i & ",""判定不可"")"
                ' Only the even rows, 4, 6 and so on up to 34, get the fill: sixteen rows in all.
                If i Mod 2 = 0 Then ws.Range("F" & i).Interior.Color = 14277081
            Next
            ws.Range("F3").Value = "前年比"
            ws.Range("E4").Value = 19980
            ' Field 3 is column C of A3:F34, filtered down to one name.
            ws.Range("A3:F34").AutoFilter(3, "=山内　雄介")
            Assert.Equal({True, True}, t.Grade())
            ' A second filter on column E turns the second mark wrong.
            ws.Range("A3:F34").AutoFilter(5, ">100")
            Assert.Equal({True, False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q2_02()
        Using t As New TaskRun("Q2_02")
            Dim ws = t.Sheets("集計")(0)
            Dim style = t.App.ActiveWorkbook.Styles.Add("表見出し")
            style.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            style.Font.Name = "ＭＳ Ｐ明朝"
            style.Font.Bold = True
            style.Interior.Color = 13608598
            ' The style is applied once as an object and once by its name, and both uses count.
            ws.Range("B13:E13").Style = style
            ws.Range("D20:D22").Style = "表見出し"
            Assert.Equal({True, True}, t.Grade())
            ' Applying it to D23 as well turns the second mark wrong.
            ws.Range("D23").Style = style
            Assert.Equal({True, False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q2_03()
        Using t As New TaskRun("Q2_03")
            Dim ws = t.Sheets("平均", "日本")
            ' 日本:中国!E12 is a 3-D reference: the average of E12 over every sheet from 日本 through
            ' 中国.
            ws(0).Range("E12").Formula = "=AVERAGE(日本:中国!E12)"
            ws(1).Activate()
            ' The page break preview is set while 日本 is active, and then 平均 is activated again.
            t.App.ActiveWindow.View = Excel.XlWindowView.xlPageBreakPreview
            ws(0).Activate()
            ws(1).PageSetup.Zoom = 74
            Assert.Equal({True, True}, t.Grade())
            ' A manual break above row 30 turns the second mark wrong.
            ws(1).HPageBreaks.Add(ws(1).Range("A30"))
            Assert.Equal({True, False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q2_04()
        Using t As New TaskRun("Q2_04")
            Dim ws = t.Sheets("実績")(0)
            Dim cells = {"販売店コード", "大森電機", "荒木　泰明", "13,720", "7,120", "95%", "20110", "上田販売", "大久保　純也", "17,380", "7,900", "104%", "30020", "千田電機販売", "久木田　博", "16,840", "16,630", "102%", "10040", "高橋電化", "野田　恭一郎", "13,270", "19,900", "108%", "30050", "東野システム", "畑　慎之介", "8,740", "7,200", "109%", "20090", "わたなべ通信システム"}
            For i = 0 To cells.Length - 1
                ' Mod binds tighter than +, so the column is (i Mod 6) + 1: each value gets its
                ' own row from row 3 down, with columns cycling A to F; i = 6 (20110) lands in A9.
                ws.Cells(i + 3, i Mod 6 + 1).Value = cells(i)
            Next
            Dim icons As Excel.IconSetCondition = ws.Range("F4:F34").FormatConditions.AddIconSetCondition()
            icons.IconSet.ID = Excel.XlIconSet.xl5Arrows
            For i = 1 To 5
                ' The five criteria get 0, 20, 40, 60 and 80 for i = 1 to 5.
                icons.IconCriteria(i).Value = (i - 1) * 20
            Next
            Assert.Equal({True, True}, t.Grade())
            ' Reversing the icon order, with the criteria unchanged, turns the second mark wrong.
            icons.ReverseOrder = True
            Assert.Equal({True, False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q2_05()
        Using t As New TaskRun("Q2_05")
            t.Sheets("担当者別売上集計")
            ' In the stub, Charts.Add makes a chart sheet named with the book's running sheet
            ' number and, with no Before or After, puts it just before the active sheet.
            Dim chart As Excel.Chart = t.App.ActiveWorkbook.Charts.Add()
            chart.ChartType = Excel.XlChartType.xlCylinderBarClustered
            ' The SERIES arguments are the name cell B3, the categories A4:A9, the values B4:B9
            ' and plot order 1.
            chart.SeriesCollection.NewSeries().Formula = "=SERIES(担当者別売上集計!$B$3,担当者別売上集計!$A$4:$A$9,担当者別売上集計!$B$4:$B$9,1)"
            Assert.Equal({True, True}, t.Grade())
            ' Only the chart type changes here, to scatter, and the first mark turns wrong.
            chart.ChartType = Excel.XlChartType.xlXYScatter
            Assert.Equal({False, True}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q2_06()
        Using t As New TaskRun("Q2_06")
            Dim ws = t.Sheets("在庫")(0)
            For Each r In {4, 5}
                ' For r = 4 the two nested IFs give 在庫あり when E4 is 25 or more, 在庫希少 when it is at
                ' least 10 but under 25, and 要発注 otherwise.
                ws.Range("D" & r).Formula = "=IF(E" & r & ">=25,""在庫あり"",IF(E" & r & ">=10,""在庫希少"",""要発注""))"
            Next
            TaskRun.Fill(ws, "C4", "1500|1,500", "E4", "25", "D3", "在庫")
            Assert.Equal({True}, t.Grade())
            ' E4 was set to 25, so with > in place of >= this formula gives 在庫希少 instead of 在庫あり;
            ' that boundary case is what makes the mark wrong.
            ws.Range("D4").Formula = "=IF(E4>25,""在庫あり"",IF(E4>=10,""在庫希少"",""要発注""))"
            Assert.Equal({False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q2_07()
        Using t As New TaskRun("Q2_07")
            Dim ws = t.Sheets("調査結果")(0)
            ' The expression is written for B4, the range's top-left cell, and Excel shifts it for
            ' every other cell; any value of 5 or more turns red.
            Dim fc As Excel.FormatCondition = ws.Range("B4:L19").FormatConditions.Add(Excel.XlFormatConditionType.xlExpression, Nothing, "=B4>=5")
            fc.Font.Color = 255
            ' The blank sheet goes right before 調査結果, at that sheet's index in the stub's sheet
            ' list.
            Dim blank = t.App.ActiveWorkbook.Sheets.Add(Before:=ws)
            Assert.Equal({True, True}, t.Grade())
            ' Any text on the new sheet turns the second mark wrong, so that sheet has to stay
            ' empty.
            blank.Range("A5:A6").Value = "メモ"
            Assert.Equal({True, False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q2_08()
        Using t As New TaskRun("Q2_08")
            Dim ws = t.Sheets("ワイン")(0)
            ws.Rows(12).Hidden = True
            ' Row 12 is hidden and then rows 10 to 22 are shown again, so no row stays hidden.
            ws.Rows("10:22").Hidden = False
            ws.Range("A1:E1").Font.Bold = True
            ws.Range("A1:E1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            ' The trailing underscore and space leave the width of a space after each number.
            ws.Range("C2:C27").NumberFormat = "#,##0_ "
            Assert.Equal({True, True}, t.Grade())
            ' The same format without that padding, on C15 alone, turns the second mark wrong.
            ws.Range("C15").NumberFormat = "#,##0"
            Assert.Equal({True, False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q2_09()
        Using t As New TaskRun("Q2_09")
            Dim art = t.Sheets("工程")(0).Shapes.AddSmartArt(New Microsoft.Office.Core.SmartArtLayout With {.Name = "ボックス循環"}).SmartArt
            For i = 1 To 4
                ' Four nodes are added to the SmartArt; a fifth turns the second mark wrong.
                art.Nodes.Add()
            Next
            Assert.Equal({True, True}, t.Grade())
            art.Nodes.Add()
            Assert.Equal({True, False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q2_10()
        Using t As New TaskRun("Q2_10")
            Dim ws = t.Sheets("日本", "アメリカ", "平均")
            ws(2).Visible = Excel.XlSheetVisibility.xlSheetHidden
            ' Hiding 平均 and then showing it again leaves it visible, which grades right.
            ws(2).Visible = Excel.XlSheetVisibility.xlSheetVisible
            Assert.Equal({True, True}, t.Grade())
            ws(2).Visible = Excel.XlSheetVisibility.xlSheetHidden
            Assert.Equal({True, False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q2_11()
        Using t As New TaskRun("Q2_11")
            Dim props = t.App.ActiveWorkbook.BuiltinDocumentProperties
            props("Author").Value = "田中花子"
            props("Manager").Value = "営業部"
            Assert.Equal({True}, t.Grade())
            ' A trailing space in Manager turns the mark wrong, so the value has to match exactly.
            props("Manager").Value = "営業部 "
            Assert.Equal({False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q2_12()
        ' The chart part holds a value axis whose title text is 千円.
        Dim chart = "<c:valAx><c:title><c:tx><c:rich><a:bodyPr/><a:lstStyle/><a:p><a:r><a:rPr lang=""ja-JP"" altLang=""en-US""/><a:t>千円</a:t></a:r></a:p></c:rich></c:tx></c:title></c:valAx>"
        Using t As New TaskRun("Q2_12", New Dictionary(Of String, String) From {{"xl/charts/chart1.xml", TaskRun.Part(chart)}})
            ' The chart is placed at 0, 0 with a size of 340.155 by 170.075 points; a height of
            ' 170.5 below turns the first mark wrong.
            Dim shape = t.Sheets("売上")(0).Shapes.AddChart(Nothing, 0, 0, 340.155, 170.075)
            Assert.Equal({True, True}, t.Grade())
            shape.Height = 170.5
            Assert.Equal({False, True}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q2_13()
        Using t As New TaskRun("Q2_13")
            Dim sheets = t.Sheets("日本", "中国", "アメリカ")
            For Each ws In sheets
                Dim table = ws.Range("A3:L14")
                ' Top, left, right, bottom and inside horizontal borders are drawn, with no inside
                ' vertical lines.
                For Each edge In {Excel.XlBordersIndex.xlEdgeTop, Excel.XlBordersIndex.xlEdgeLeft, Excel.XlBordersIndex.xlEdgeRight, Excel.XlBordersIndex.xlEdgeBottom, Excel.XlBordersIndex.xlInsideHorizontal}
                    table.Borders(edge).LineStyle = Excel.XlLineStyle.xlContinuous
                Next
                ws.Range("A3:L3").Interior.Color = 9420794
            Next
            Assert.Equal({True, True}, t.Grade())
            ' A fill on M14 of アメリカ, outside A3:L14, turns the second mark wrong.
            sheets(2).Range("M14").Interior.Color = 9420794
            Assert.Equal({True, False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q2_14()
        Using t As New TaskRun("Q2_14")
            Dim ps = t.Sheets("案内")(0).PageSetup
            ' Page layout view is switched on before the header and footer picture are set.
            t.App.ActiveWindow.View = Excel.XlWindowView.xlPageLayoutView
            ps.RightHeader = "&D"
            Dim pic = ps.CenterFooterPicture
            pic.Filename = IO.Path.Combine(t.Quest.StudyWorkFolderPath, "花.gif")
            pic.ColorType = Microsoft.Office.Core.MsoPictureColorType.msoPictureGrayscale
            pic.Brightness = 0.6
            pic.Contrast = 0.4
            Assert.Equal({True, True, True}, t.Grade())
            ' Only the contrast changes, from 0.4 to 0.5, and only the third of the three marks
            ' turns wrong.
            pic.Contrast = 0.5
            Assert.Equal({True, True, False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q2_15()
        Using t As New TaskRun("Q2_15")
            Dim ws = t.Sheets("調査結果", "入れ替え")
            TaskRun.Fill(ws(0), "L1", "単位：時間")
            ws(0).Range("L1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            For y = 0 To 12
                For x = 0 To 18
                    ' Each cell gets the text x-y, except at four positions: 年齢 at x 0, y 0; その他
                    ' at x 0, y 11; 平均 at x 17, y 0; and 2.80 at x 17, y 11.
                    Dim text = If(x = 0 And y = 0, "年齢", If(x = 0 And y = 11, "その他", If(x = 17 And y = 0, "平均", If(x = 17 And y = 11, "2.80", x & "-" & y))))
                    ' The same text goes to 調査結果 at row x + 3, column y + 1, and to 入れ替え at row y
                    ' + 1, column x + 1, making a transposed copy: 平均 (x 17, y 0) lands in A20 on
                    ' the first sheet and in R1 on the second.
                    ws(0).Cells(x + 3, y + 1).Value = text
                    ws(1).Cells(y + 1, x + 1).Value = text
                Next
            Next
            ' Red sits in the low byte: 166 + 142 × 256 + 218 × 65536 = 14323366.
            ws(1).Range("A1:A12").Interior.Color = 166 + 142 * 256 + 218 * 65536
            ws(1).Range("R1:R12").Interior.Color = 217 + 217 * 256 + 217 * 65536
            ws(1).Range("B1:Q12").Interior.Color = 0
            Assert.Equal({True, True}, t.Grade())
            ' C5 of 入れ替え is x 2, y 4 and holds 2-4; changing it turns the second mark wrong.
            ws(1).Range("C5").Value = "1.5"
            Assert.Equal({True, False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q2_16()
        Using t As New TaskRun("Q2_16")
            Dim ws = t.Sheets("売上管理")(0)
            t.App.ActiveWorkbook.Names.Add("平成21年売上", "=売上管理!$D$4:$D$34")
            ws.Range("I3").Formula = "=COUNT(平成21年売上)"
            Assert.Equal({True, True}, t.Grade())
            ' COUNT counts only numbers, while COUNTA counts every non-empty cell; switching to
            ' COUNTA turns the second mark wrong.
            ws.Range("I3").Formula = "=COUNTA(平成21年売上)"
            Assert.Equal({True, False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q2_17()
        Using t As New TaskRun("Q2_17")
            Dim shapes = t.Sheets("在庫")(0).Shapes
            Dim oval = shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeRectangle, 0, 0, 50, 50)
            oval.Name = "円/楕円 1"
            oval.AutoShapeType = Microsoft.Office.Core.MsoAutoShapeType.msoShapeRoundedRectangle
            Dim box = shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeRoundedRectangle, 0, 0, 50, 50)
            box.Name = "角丸四角形 2"
            box.TextFrame2.TextRange.Text = "分類別在庫数"
            Assert.Equal({True, True}, t.Grade())
            ' Renaming the box turns the first mark wrong, so that mark depends on the name 角丸四角形
            ' 2.
            box.Name = "見出し"
            Assert.Equal({False, True}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q2_18()
        Using t As New TaskRun("Q2_18")
            Dim ws = t.Sheets("前年比")(0)
            ws.Range("A14").Value = "※対21年前年度比：105.9%"
            Assert.Equal({True}, t.Grade())
            ' Adding a link to the cell, with its text left as it was, turns the mark wrong.
            ws.Range("A14").Hyperlinks.Add(ws.Range("A14"), "http://localhost/")
            Assert.Equal({False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q2_19()
        Using t As New TaskRun("Q2_19")
            Dim ws = t.Sheets("売上")(0)
            TaskRun.Fill(ws, "F4", "=IFERROR(E4/D4,""判定不可"")", "F3", "前年比", "F5", "=E5/D5", "E4", "19980|19,980")
            ' Zoom False makes the page setup use its fit-to-page settings instead of a
            ' percentage; a zoom of 90 turns the second mark wrong.
            ws.PageSetup.Zoom = False
            Assert.Equal({True, True}, t.Grade())
            ws.PageSetup.Zoom = 90
            Assert.Equal({True, False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q2_20()
        Using t As New TaskRun("Q2_20")
            Dim ws = t.Sheets("日程")(0)
            ws.Range("E12").Value = 35
            For Each a In {"A4:A8", "A9:A13", "A14:A18"}
                ' Three blocks of five rows each in column A are merged.
                ws.Range(a).Merge()
            Next
            Assert.Equal({True, True}, t.Grade())
            ' Centering only the middle block turns the second mark wrong.
            ws.Range("A9:A13").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Assert.Equal({True, False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q2_21()
        Using t As New TaskRun("Q2_21")
            Dim ws = t.Sheets("ワイン", "イタリア")
            For i = 2 To 27
                ' For i = 2 this is =C2-C2*$I$1; the $ signs keep every row pointing at I1.
                ws(0).Range("D" & i).Formula = "=C" & i & "-C" & i & "*$I$1"
            Next
            TaskRun.Fill(ws(0), "D1", "卸値", "C2", "1800", "E27", "ロゼ")
            ws(0).Range("D27").Borders.LineStyle = Excel.XlLineStyle.xlContinuous
            ' D27 first gets borders on all sides, and then only its top edge is made dotted.
            ws(0).Range("D27").Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = Excel.XlLineStyle.xlDot
            ws(0).Range("A1:F27").AutoFilter(6, "=イタリア")
            TaskRun.Fill(ws(1), "A1", "品名コード", "B1", "品名", "C1", "種別", "A2", "1007", "B2", "オランシェ", "C2", "スパークリング", "A3", "1017", "B3", "ルグランジェ", "C3", "ロゼ", "A4", "1020", "B4", "キルヒアイス", "C4", "ロゼ")
            ws(1).Range("A2:C4").Borders.LineStyle = Excel.XlLineStyle.xlContinuous
            Assert.Equal({True, True}, t.Grade())
            ' D26's bottom edge lies on the same line as D27's dotted top; drawing it solid turns
            ' the first mark wrong.
            ws(0).Range("D26").Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
            Assert.Equal({False, True}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q2_22()
        Using t As New TaskRun("Q2_22")
            Dim ws = t.Sheets("集計")(0)
            ' Only the font size is set on the new style.
            t.App.ActiveWorkbook.Styles.Add("表見出し").Font.Size = 12
            Assert.Equal({True, True}, t.Grade())
            ' Merging B2:C2 turns the second mark wrong.
            ws.Range("B2:C2").Merge()
            Assert.Equal({True, False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q2_23()
        Using t As New TaskRun("Q2_23")
            Dim ws = t.Sheets("目標", "年度別")(0)
            For i = 4 To 10
                ' For i = 4 this compares 年度別!C4 with the target in B4 of this sheet.
                ws.Range("C" & i).Formula = "=IF(年度別!C" & i & ">=B" & i & ",""達成"",""未達成"")"
            Next
            TaskRun.Fill(ws, "C3", "目標達成状況", "B4", "60000")
            Dim c10 = ws.Range("C10")
            ' C10 first gets solid lines on all edges; the top is then made a thick double line,
            ' and the bottom and right are made medium.
            c10.Borders.LineStyle = Excel.XlLineStyle.xlContinuous
            c10.Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = Excel.XlLineStyle.xlDouble
            c10.Borders(Excel.XlBordersIndex.xlEdgeTop).Weight = Excel.XlBorderWeight.xlThick
            c10.Borders(Excel.XlBordersIndex.xlEdgeBottom).Weight = Excel.XlBorderWeight.xlMedium
            c10.Borders(Excel.XlBordersIndex.xlEdgeRight).Weight = Excel.XlBorderWeight.xlMedium
            Assert.Equal({True, True}, t.Grade())
            ' A red fill on C7 turns the second mark wrong.
            ws.Range("C7").Interior.Color = 255
            Assert.Equal({True, False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q2_24()
        Using t As New TaskRun("Q2_24")
            Dim pdf = IO.Path.Combine(t.Quest.StudyCurrentFolderPath, "調査結果.pdf")
            t.Sheets("日本")(0).Range("B8").AddComment("田中:" & vbLf & "睡眠時間が一番短い")
            ' Byte(77000) gives a 77,001-byte PDF, which grades right; 80,001 bytes below turns
            ' the second mark wrong.
            IO.File.WriteAllBytes(pdf, New Byte(77000) {})
            Assert.Equal({True, True}, t.Grade())
            IO.File.WriteAllBytes(pdf, New Byte(80000) {})
            Assert.Equal({True, False}, t.Grade())
            IO.File.Delete(pdf)
        End Using
    End Sub

    <Fact>
    Public Sub Q2_25()
        Using t As New TaskRun("Q2_25")
            Dim ws = t.Sheets("売上管理")(0)
            ' Without the four names neither mark records a check, and an empty result is wrong.
            Assert.Equal({False, False}, t.Grade())
            Dim names = t.App.ActiveWorkbook.Names
            names.Add("担当者名", "=売上管理!$C$4:$C$34")
            names.Add("平成22年売上", "=売上管理!$E$4:$E$34")
            names.Add("平成21年売上", "=売上管理!$D$4:$D$34")
            names.Add("販売店", "=売上管理!$B$4:$B$34")
            ' I4 and I5 each match the name in H of their own row.
            TaskRun.Fill(ws, "I4", "=SUMIF(担当者名,H4,平成22年売上)", "I5", "=SUMIF(担当者名,H5,平成22年売上)", "H4", "荒木泰明")
            Assert.Equal({True, True}, t.Grade())
            ' With I5 pointing at H4 instead of H5, the second mark turns wrong.
            ws.Range("I5").Formula = "=SUMIF(担当者名,H4,平成22年売上)"
            Assert.Equal({True, False}, t.Grade())
        End Using
    End Sub
End Class
