Imports System.Windows.Forms

''' <summary>
''' The main window: the task list, and buttons that open the selected task in Excel, grade it
''' and close it.
''' </summary>
Public Class frmMain
    Inherits Form

#Region "プロパティ & フィールド"

    ''' <summary>
    ''' Kept in the same order as the items of lstQuest, so StartQuest can look up a task by
    ''' lstQuest.SelectedIndex.
    ''' </summary>
    Private ReadOnly _Quests As List(Of clsExamQuest)
    ''' <summary>
    ''' One Office window serves every task while the form lives: a task's Open starts Office only
    ''' when it is not already running, and only OnFormClosed quits it.
    ''' </summary>
    Private ReadOnly _Office As clsOfficeWindow = CType(Activator.CreateInstance(clsMos.GetOfficeType()), clsOfficeWindow)
    ''' <summary>The open task, or Nothing.</summary>
    Private _Quest As clsOfficeQuest
    Friend ReadOnly lstQuest As New ListBox With {.Dock = DockStyle.Fill}
    Friend ReadOnly lstResult As New ListBox With {.Dock = DockStyle.Bottom, .Height = 90}
    Friend ReadOnly btnStart As New Button With {.Text = "開始", .AutoSize = True}
    Friend ReadOnly btnMark As New Button With {.Text = "採点", .AutoSize = True}
    Friend ReadOnly btnClose As New Button With {.Text = "終了", .AutoSize = True}

#End Region

    Public Sub New()
        Text = clsMos.AppConstName & " " & clsMos.TextName & " " & clsMos.LevelName
        Icon = New System.Drawing.Icon(GetType(frmMain).Assembly.GetManifestResourceStream(clsMos._IconName))
        Size = New System.Drawing.Size(420, 480)
        _Quests = clsExamQuest.Load(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "QuestList.txt"))
        lstQuest.Items.AddRange(_Quests.Select(Function(q) q.ClassName).ToArray())
        ' The task list must hold at least one line; with no items, setting index 0 raises an
        ' exception here.
        lstQuest.SelectedIndex = 0
        Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .AutoSize = True}
        buttons.Controls.AddRange(New Control() {btnStart, btnMark, btnClose})
        ' lstQuest is first in the collection, so it is laid out last and fills whatever space the
        ' bottom-docked result list and button row leave.
        Controls.AddRange(New Control() {lstQuest, lstResult, buttons})
        AddHandler btnStart.Click, AddressOf StartQuest
        AddHandler btnMark.Click, AddressOf MarkQuest
        AddHandler btnClose.Click, AddressOf CloseQuest
    End Sub

#Region "課題の開始・採点・終了"

    ''' <summary>Opens the selected task in Excel; a missing workbook is reported and the task stays closed.</summary>
    Private Sub StartQuest(ByVal sender As Object, ByVal e As EventArgs)
        ' Any open task is closed first, so its workbook is shut before the next one opens; Office
        ' keeps running.
        CloseQuest(sender, e)
        Dim record As clsExamQuest = _Quests(lstQuest.SelectedIndex)
        ' A class name in the task list that matches no type raises an exception here, before the
        ' results are cleared.
        Dim quest As clsOfficeQuest = clsOfficeQuest.Create(record)
        lstResult.Items.Clear()
        ' Open also returns False when Office cannot start; in either case _Quest stays Nothing,
        ' so Mark and Close do nothing.
        If quest.Open(_Office) Then
            _Quest = quest
            lstResult.Items.Add(record.ClassName & " を開きました。")
        Else
            lstResult.Items.Add("問題ファイルが見つかりません: " & record.FileName)
        End If
    End Sub

    ''' <summary>Grades the open task: one line a mark.</summary>
    Private Sub MarkQuest(ByVal sender As Object, ByVal e As EventArgs)
        If _Quest Is Nothing Then Exit Sub
        lstResult.Items.Clear()
        Dim results As List(Of Boolean) = _Quest.Mark()
        For i As Integer = 0 To results.Count - 1
            ' Mark1 always runs, and Mark2 and Mark3 run only when the task overrides them, so
            ' there are one to three lines; {True, False} gives "採点1: 正解" and "採点2: 不正解".
            lstResult.Items.Add("採点" & (i + 1) & ": " & If(results(i), "正解", "不正解"))
        Next
    End Sub

    ''' <summary>Closes the open task.</summary>
    Private Sub CloseQuest(ByVal sender As Object, ByVal e As EventArgs)
        If _Quest Is Nothing Then Exit Sub
        _Quest.Close()
        ' Clearing the field makes a second Close do nothing.
        _Quest = Nothing
    End Sub

    Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
        CloseQuest(Me, e)
        ' CloseOffice does nothing when Office was never started.
        _Office.CloseOffice()
        MyBase.OnFormClosed(e)
    End Sub

#End Region

End Class
