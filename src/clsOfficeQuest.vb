''' <summary>
''' Base of every task: the task's record, its Office window, its folders, the hooks the tasks
''' override, and the run of one task (Open, Mark, Close).
''' </summary>
Public MustInherit Class clsOfficeQuest

#Region "プロパティ & フィールド"

    ''' <summary>The task's record from the task list.</summary>
    Protected _ExamQuest As clsExamQuest
    ''' <summary>The Office window the task runs in.</summary>
    Protected _Office As clsOfficeWindow
    ''' <summary>Where the clip-art search text is kept, under the current user.</summary>
    Private Const _ClipSearchKey As String = "Software\Microsoft\Office\14.0\Common\ClipArt"

    ''' <summary>The folder shipped with the program that holds the practice files.</summary>
    Public ReadOnly Property StudyWorkFolderPath() As String
        Get
            Return IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "StudyWork")
        End Get
    End Property

    ''' <summary>The learner's folder under Documents, created when missing.</summary>
    Public ReadOnly Property StudyCurrentFolderPath() As String
        Get
            Dim path As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), clsMos._StudyFolderName)
            IO.Directory.CreateDirectory(path)
            Return path
        End Get
    End Property

#End Region

#Region "実行 (Open, Mark, Close)"

    ''' <summary>Creates the task class named by the record.</summary>
    Public Shared Function Create(ByVal record As clsExamQuest) As clsOfficeQuest
        Dim quest As clsOfficeQuest = CType(Activator.CreateInstance(Type.GetType(GetType(clsOfficeQuest).Namespace & "." & record.ClassName, True)), clsOfficeQuest)
        quest._ExamQuest = record
        Return quest
    End Function

    ''' <summary>
    ''' Opens the task: _Initialise, BeforeOpen, Office (started when not open), AfterOpen, the
    ''' task workbook from StudyWorkFolderPath, AfterLoad. False when the workbook is missing.
    ''' </summary>
    Public Function Open(ByVal office As clsOfficeWindow) As Boolean
        _Office = office
        _Initialise()
        BeforeOpen()
        If Not office.OpenOffice() Then Return False
        AfterOpen()
        If _ExamQuest.FileName <> "" AndAlso Not office.OpenFile(IO.Path.Combine(StudyWorkFolderPath, _ExamQuest.FileName)) Then
            Return False
        End If
        AfterLoad()
        Return True
    End Function

    ''' <summary>Runs Mark1, Mark2, Mark3 in order on this instance, only those the task defines.</summary>
    Public Function Mark() As List(Of Boolean)
        Dim results As New List(Of Boolean)
        results.Add(Mark1())
        If _Defines("Mark2") Then results.Add(Mark2())
        If _Defines("Mark3") Then results.Add(Mark3())
        Return results
    End Function

    ''' <summary>Closes the task: BeforeClose, every workbook, AfterClose.</summary>
    Public Sub Close()
        BeforeClose()
        If _Office.IsOpen Then _Office.CloseFile()
        AfterClose()
    End Sub

    Private Function _Defines(ByVal name As String) As Boolean
        Dim m = Me.GetType().GetMethod(name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
        Return m.DeclaringType IsNot GetType(clsOfficeQuest)
    End Function

#End Region

#Region "フック"

    Protected Overridable Sub _Initialise()
    End Sub
    Public Overridable Sub BeforeOpen()
    End Sub
    Public Overridable Sub AfterOpen()
    End Sub
    Public Overridable Sub AfterLoad()
    End Sub
    Public Overridable Sub BeforeClose()
    End Sub
    Public Overridable Sub AfterClose()
    End Sub

    Protected Overridable Function Mark1() As Boolean
        Return False
    End Function
    Protected Overridable Function Mark2() As Boolean
        Return False
    End Function
    Protected Overridable Function Mark3() As Boolean
        Return False
    End Function

#End Region

#Region "共有ヘルパー"

    ''' <summary>True when text starts with prefix.</summary>
    Public Shared Function BeginWith(ByVal text As String, ByVal prefix As String) As Boolean
        Return text IsNot Nothing AndAlso text.StartsWith(prefix, StringComparison.Ordinal)
    End Function

    ''' <summary>True when the displayed text equals the expected text.</summary>
    Public Shared Function CompStr(ByVal actual As Object, ByVal expected As String) As Boolean
        Return actual IsNot Nothing AndAlso CStr(actual) = expected
    End Function

    ''' <summary>True when both paths name the same file (case is ignored, as on Windows).</summary>
    Public Shared Function CompPathName(ByVal path1 As String, ByVal path2 As String) As Boolean
        If path1 Is Nothing OrElse path2 Is Nothing Then Return False
        Return String.Equals(IO.Path.GetFullPath(path1), IO.Path.GetFullPath(path2), StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>Office's current clip-art search text ("" when none).</summary>
    Public Shared Function GetClipSearchString() As String
        Dim value As Object = clsCommon.GetRegValue(_ClipSearchKey, "SearchText")
        Return If(value Is Nothing, "", CStr(value))
    End Function

    Public Shared Sub SetClipSearchString(ByVal s As String)
        Using key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(_ClipSearchKey)
            key.SetValue("SearchText", If(s, ""))
        End Using
    End Sub

#End Region

End Class
