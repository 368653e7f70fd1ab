''' <summary>
''' One task of the task list (QuestList.txt): the task class and the file name of its
''' practice workbook ("" when the task has none).
''' </summary>
Public Class clsExamQuest

#Region "プロパティ & フィールド"

    Public ReadOnly ClassName As String
    Public ReadOnly FileName As String

#End Region

    Public Sub New(ByVal className As String, ByVal fileName As String)
        Me.ClassName = className
        Me.FileName = fileName
    End Sub

    ''' <summary>Reads the task list: one task a line, the class name and the file name separated by a tab.</summary>
    Public Shared Function Load(ByVal path As String) As List(Of clsExamQuest)
        Dim list As New List(Of clsExamQuest)
        For Each line As String In IO.File.ReadAllLines(path, System.Text.Encoding.UTF8)
            If line.Trim() = "" Then Continue For
            Dim parts As String() = line.Split(ControlChars.Tab)
            list.Add(New clsExamQuest(parts(0).Trim(), If(parts.Length > 1, parts(1).Trim(), "")))
        Next
        Return list
    End Function

End Class
