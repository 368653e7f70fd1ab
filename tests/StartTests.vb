Imports System.Windows.Forms

Public Class StartTests

    <Fact>
    Public Sub MainWindowOpensGradesAndClosesATask()
        Using form As New frmMain()
            form.Show()
            Assert.Equal(126, form.lstQuest.Items.Count)
            form.lstQuest.SelectedItem = "Q3_11"
            form.btnStart.PerformClick()
            form.btnMark.PerformClick()
            Assert.Equal({"採点1: 不正解", "採点2: 不正解"}, form.lstResult.Items.Cast(Of String)().ToArray())
            form.btnClose.PerformClick()
            form.lstResult.Items.Clear()
            form.btnMark.PerformClick()
            Assert.Empty(form.lstResult.Items)
        End Using
    End Sub

End Class
