Imports System.Windows.Forms

''' <summary>
''' Each test drives the real window or a TaskRun against the practice workbooks in StudyWork.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub MainWindowOpensGradesAndClosesATask()
        Using form As New frmMain()
            form.Show()
            ' Pins how many tasks the list shows, so adding or removing a task changes this
            ' number.
            Assert.Equal(126, form.lstQuest.Items.Count)
            ' Q1_22 quits Excel when it closes, so starting the next task must start Excel again.
            form.lstQuest.SelectedItem = "Q1_22"
            form.btnStart.PerformClick()
            form.lstQuest.SelectedItem = "Q3_11"
            form.btnStart.PerformClick()
            ' Nothing was entered on Q3_11, so both of its marks come back incorrect.
            form.btnMark.PerformClick()
            Assert.Equal({"採点1: 不正解", "採点2: 不正解"}, form.lstResult.Items.Cast(Of String)().ToArray())
            form.btnClose.PerformClick()
            ' Clearing the list first shows that Mark adds no line once the task is closed.
            form.lstResult.Items.Clear()
            form.btnMark.PerformClick()
            Assert.Empty(form.lstResult.Items)
        End Using
    End Sub

    <Fact>
    Public Sub MissingWorkbookLeavesTheTaskClosed()
        Dim file = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "StudyWork", "2-01.xlsx")
        ' Finally puts the file back so later tests find it. Tests run one at a time, so no other
        ' test sees it missing.
        IO.File.Move(file, file & ".bak")
        Try
            Using form As New frmMain()
                form.Show()
                form.lstQuest.SelectedItem = "Q2_01"
                form.btnStart.PerformClick()
                Assert.Equal({"問題ファイルが見つかりません: 2-01.xlsx"}, form.lstResult.Items.Cast(Of String)().ToArray())
                form.btnMark.PerformClick()
                ' The failed start leaves no task open, so Mark adds nothing to the single error
                ' line.
                Assert.Equal(1, form.lstResult.Items.Count)
            End Using
        Finally
            IO.File.Move(file & ".bak", file)
        End Try
    End Sub

    <Fact>
    Public Sub WorkbookThatIsNoPackageFailsTheDrawingMark()
        ' A zero-byte file is not a zip package, so the mark that reads parts from the workbook
        ' file cannot pass.
        IO.File.WriteAllBytes(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "StudyWork", "1-19.xlsx"), New Byte() {})
        Using t As New TaskRun("Q1_19")
            TaskRun.Fill(t.Sheets("販売数")(0), "G4", "=MAX(D4:D34)", "F4", "最高販売数")
            ' The formula mark is checked in the open workbook and passes, while the drawing mark
            ' fails.
            Assert.Equal({True, False}, t.Grade())
        End Using
    End Sub

End Class
