Imports Excel = Microsoft.Office.Interop.Excel

''' <summary>Exam 3: each task grades right work as right and one mistake as wrong.</summary>
Public Class Exam3Tests

    <Fact>
    Public Sub Q3_01()
        Using t As New TaskRun("Q3_01")
            Dim group = t.Sheets("売上")(0).Range("G4:G11").SparklineGroups.Add(Excel.XlSparkType.xlSparkColumn, "B4:E11")
            group.Axes.Vertical.MinScaleType = Excel.XlSparkScale.xlSparkScaleCustom
            group.Axes.Vertical.CustomMinScaleValue = 0
            Assert.Equal({True}, t.Grade())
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
                ws(0).Columns(c).Width = widths(c - 1)
            Next
            TaskRun.Fill(ws(0), "A1", "海外航空券優待価格表（11月分）", "C3", "標準価格", "E5", "0", "F6", "0", "E11", "0", "F12", "0", "E1", "11月1日現在", "F1", "95|1$ = 95.00円")
            ws(0).Range("A3:F3").Interior.Color = 7640481
            For r = 4 To 12 Step 2
                ws(0).Range("A" & r & ":F" & r).Interior.Color = 14936812
            Next
            ws(0).Range("A3:F13").Borders.LineStyle = Excel.XlLineStyle.xlContinuous
            ws(0).Range("A3:F3").Font.Bold = True
            ws(0).Range("A3:F3").Font.Size = 10
            ws(0).Range("A3:F3").Font.Color = 16777215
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
            Microsoft.Win32.Registry.CurrentUser.CreateSubKey(key).SetValue("ViewFixedFormat", 0)
            IO.File.WriteAllBytes(xps, New Byte(158000) {})
            Assert.Equal({True, True}, t.Grade())
            Microsoft.Win32.Registry.CurrentUser.DeleteSubKey(key)
            Assert.Equal({True, False}, t.Grade())
            IO.File.Delete(xps)
        End Using
    End Sub

    <Fact>
    Public Sub Q3_04()
        Using t As New TaskRun("Q3_04")
            Dim ws = t.Sheets("Sheet1")(0)
            t.App.ActiveWorkbook.Names.Add("希望職種", "=Sheet1!$A$2")
            t.App.ActiveWorkbook.Names.Add("希望形態", "=Sheet1!$B$2")
            ws.Range("C2").Formula = "=COUNTIFS(D5:D21,希望形態,B5:B21,希望職種)"
            Assert.Equal({True, True}, t.Grade())
            ws.Range("C3").Formula = "=COUNTIFS(D5:D21,希望形態)"
            Assert.Equal({True, False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q3_05()
        Using t As New TaskRun("Q3_05")
            Dim ws = t.Sheets("入金")(0)
            ws.Range("A5:J36").Borders.LineStyle = Excel.XlLineStyle.xlContinuous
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
            Dim heads = "番号,沿線,最寄駅,徒歩,種別,専有面積（㎡）,家賃,保証金,築年数".Split(","c)
            For c = 1 To 9
                ws.Cells(3, c).Value = heads(c - 1)
            Next
            ws.Range("A3:I3").Interior.Color = 7640481
            ws.Range("A3:I3").Font.Bold = True
            ws.Range("A4").Value = "1"
            ws.PageSetup.PrintTitleRows = "$1:$3"
            ws.PageSetup.DifferentFirstPageHeaderFooter = True
            ws.PageSetup.FirstPage.RightHeader.Text = "&D"
            Assert.Equal({True, True, True}, t.Grade())
            ws.Range("E3").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Assert.Equal({False, True, True}, t.Grade())
        End Using
    End Sub
End Class
