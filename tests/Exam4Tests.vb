Imports Excel = Microsoft.Office.Interop.Excel

''' <summary>Exam 4: each task grades right work as right and one mistake as wrong.</summary>
Public Class Exam4Tests

    <Fact>
    Public Sub Q4_01()
        Using t As New TaskRun("Q4_01")
            Dim ws = t.Sheets("予約", "料金")
            ws(0).Range("D14:E14,G14:H14,F15,E16,H16,G21,F31,D32").Select()
            ws(1).Activate()
            Assert.Equal({True}, t.Grade())
            Assert.Same(ws(1), t.App.ActiveWorkbook.ActiveSheet)
            ws(0).Range("D14:E14,G14:H14,F15,E16,H16,G21,F31").Select()
            Assert.Equal({False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q4_02()
        Using t As New TaskRun("Q4_02")
            Dim ws = t.Sheets("食品", "成分表")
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
            db.BarColor.ColorIndex = 38
            db.BarColor.Color = 5920255
            ws(0).PageSetup.Orientation = Excel.XlPageOrientation.xlLandscape
            ws(0).Activate()
            t.App.ActiveWindow.View = Excel.XlWindowView.xlPageLayoutView
            ws(1).Activate()
            Assert.Equal({True, True}, t.Grade())
            ws(1).PageSetup.Orientation = Excel.XlPageOrientation.xlLandscape
            Assert.Equal({True, False}, t.Grade())
        End Using
    End Sub

    <Fact>
    Public Sub Q4_05()
        Using t As New TaskRun("Q4_05")
            Dim ws = t.Sheets("Sheet1")(0)
            Dim e3 = ws.Range("E3"), i15 = ws.Range("I15")
            Dim shape = ws.Shapes.AddChart(Excel.XlChartType.xlXYScatter, e3.Left, e3.Top, i15.Left + i15.Width - e3.Left, i15.Top + i15.Height - e3.Top)
            shape.Chart.SeriesCollection.NewSeries().Formula = "=SERIES(,Sheet1!$B$4:$B$23,Sheet1!$C$4:$C$23,1)"
            shape.Chart.HasLegend = False
            Assert.Equal({True, True, True}, t.Grade())
            shape.Top += 10
            Assert.Equal({True, True, False}, t.Grade())
        End Using
    End Sub
End Class
