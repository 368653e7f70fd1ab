Imports Excel = Microsoft.Office.Interop.Excel

' The tasks share the practice files, the learner's folder and the registry: run one test at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs one task as the main window does: the record from the task list, the office window
''' from clsMos.GetOfficeType(), Open, Mark and Close. The test then acts as the learner on App.
''' </summary>
Public Class TaskRun
    Implements IDisposable

    Public Shared ReadOnly Quests As List(Of clsExamQuest) = clsExamQuest.Load(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "QuestList.txt"))
    Public ReadOnly Office As clsExcelWindow = CType(Activator.CreateInstance(clsMos.GetOfficeType()), clsExcelWindow)
    Public ReadOnly Quest As clsOfficeQuest
    Public ReadOnly Record As clsExamQuest

    ''' <summary>Opens the task; package, when given, is written as the task workbook's file first.</summary>
    Public Sub New(name As String, Optional package As Dictionary(Of String, String) = Nothing)
        Record = Quests.First(Function(q) q.ClassName = name)
        If package IsNot Nothing Then WritePackage(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "StudyWork", Record.FileName), package)
        Quest = clsOfficeQuest.Create(Record)
        Assert.True(Quest.Open(Office))
    End Sub

    Public ReadOnly Property App As Excel.Application
        Get
            Return Office.App
        End Get
    End Property

    ''' <summary>The active workbook's sheets, renamed (and added) to these names in order.</summary>
    Public Function Sheets(ParamArray names As String()) As Excel.Worksheet()
        Dim book = App.ActiveWorkbook
        Dim result As New List(Of Excel.Worksheet)
        For i = 0 To names.Length - 1
            If i >= book.Sheets.Count Then book.Sheets.Add(After:=book.Sheets(book.Sheets.Count))
            Dim ws As Excel.Worksheet = book.Sheets(i + 1)
            ws.Name = names(i)
            result.Add(ws)
        Next
        Return result.ToArray()
    End Function

    ''' <summary>Sets each address's value (and its displayed text when given as "value|text").</summary>
    Public Shared Sub Fill(ws As Excel.Worksheet, ParamArray cells As String())
        For i = 0 To cells.Length - 1 Step 2
            Dim parts = cells(i + 1).Split("|"c)
            ws.Range(cells(i)).Formula = parts(0)
            If parts.Length > 1 Then ws.Range(cells(i)).Text = parts(1)
        Next
    End Sub

    Public Function Grade() As Boolean()
        Return Quest.Mark().ToArray()
    End Function

    Public Shared Sub WritePackage(path As String, parts As Dictionary(Of String, String))
        IO.File.Delete(path)
        Using zip = IO.Compression.ZipFile.Open(path, IO.Compression.ZipArchiveMode.Create)
            For Each p In parts
                Using w As New IO.StreamWriter(zip.CreateEntry(p.Key).Open())
                    w.Write(p.Value)
                End Using
            Next
        End Using
    End Sub

    ''' <summary>A drawing or chart part around inner, with the prefixes the marks use.</summary>
    Public Shared Function Part(inner As String) As String
        Return "<r xmlns:xdr=""http://schemas.openxmlformats.org/drawingml/2006/spreadsheetDrawing"" xmlns:a=""http://schemas.openxmlformats.org/drawingml/2006/main"" xmlns:a14=""http://schemas.microsoft.com/office/drawing/2010/main"" xmlns:c=""http://schemas.openxmlformats.org/drawingml/2006/chart"">" & inner & "</r>"
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Quest.Close()
        Office.CloseOffice()
    End Sub
End Class
