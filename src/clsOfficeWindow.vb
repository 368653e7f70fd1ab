Imports System.Runtime.InteropServices
Imports Allevo.Windows.Win32

Namespace Global.Allevo.Office

    ''' <summary>
    ''' Base of the Office window of a task: starts and ends the Office application once, opens
    ''' and closes files through the overrides, and finds the application's windows.
    ''' </summary>
    Public MustInherit Class clsOfficeWindow

#Region "プロパティ & フィールド"

        ''' <summary>Set before the program closes a file itself.</summary>
        Protected _CanClose As Boolean
        Private _IsOpen As Boolean

        ''' <summary>The Office main window; zero while none is known.</summary>
        Public Overridable ReadOnly Property Hwnd() As IntPtr
            Get
                Return IntPtr.Zero
            End Get
        End Property

        ''' <summary>True from OpenOffice until CloseOffice.</summary>
        Public ReadOnly Property IsOpen() As Boolean
            Get
                Return _IsOpen
            End Get
        End Property

#End Region

#Region "起動と終了 (OpenOffice, CloseOffice)"

        ''' <summary>Starts Office unless it is open, saving settings before and after the start. False when it could not start.</summary>
        Public Function OpenOffice() As Boolean
            If _IsOpen Then Return True
            _EscapePropertiesBeforeOpen()
            _IsOpen = _OpenOffice()
            If _IsOpen Then _EscapePropertiesAfterOpen()
            Return _IsOpen
        End Function

        ''' <summary>Restores the settings, quits and releases Office. A second call does nothing.</summary>
        Public Sub CloseOffice()
            If Not _IsOpen Then Exit Sub
            _IsOpen = False
            _RestoreProperties()
            _Quit()
            _Release()
        End Sub

        Protected MustOverride Function _OpenOffice() As Boolean
        Protected MustOverride Sub _Quit()
        Protected MustOverride Overloads Function _Release() As Integer
        Public MustOverride Function OpenFile(ByVal fileName As String) As Boolean
        Public MustOverride Function CloseFile() As Boolean
        Protected MustOverride Sub _EscapePropertiesBeforeOpen()
        Protected MustOverride Sub _EscapePropertiesAfterOpen()
        Protected MustOverride Sub _RestoreProperties()

        ''' <summary>Releases one COM reference; a plain object is just let go.</summary>
        Protected Overloads Function _Release(ByVal obj As Object) As Integer
            If obj IsNot Nothing AndAlso Marshal.IsComObject(obj) Then Return Marshal.ReleaseComObject(obj)
            Return 0
        End Function

#End Region

#Region "ウィンドウ (SetForeground, GetDialogBox)"

        ''' <summary>Brings the Office main window to the front.</summary>
        Public Sub SetForeground()
            If Hwnd <> IntPtr.Zero Then clsWinApi.SetForegroundWindow(Hwnd)
        End Sub

        ''' <summary>An open standard dialog (#32770) of the Office process, else zero.</summary>
        Public Overridable Function GetDialogBox() As IntPtr
            If clsWinApi.IsWindow(Hwnd) = 0 Then Return IntPtr.Zero
            Dim pid As Integer = 0
            clsWinApi.GetWindowThreadProcessId(Hwnd, pid)
            Return _GetDialogBox("#32770", Nothing, pid)
        End Function

        ''' <summary>Fills list with the top-level windows of className whose title holds windowTitle.</summary>
        Protected Sub _RefreshWindowHandleList(ByVal list As List(Of IntPtr), ByVal className As String, ByVal windowTitle As String)
            list.Clear()
            Dim hwnd As IntPtr = clsWinApi.FindWindowEx(IntPtr.Zero, IntPtr.Zero, className, Nothing)
            Do While hwnd <> IntPtr.Zero
                Dim title As New System.Text.StringBuilder(256)
                clsWinApi.GetWindowText(hwnd, title, title.Capacity)
                If title.ToString().Contains(windowTitle) Then list.Add(hwnd)
                hwnd = clsWinApi.FindWindowEx(IntPtr.Zero, hwnd, className, Nothing)
            Loop
        End Sub

        ''' <summary>The first window of className owned by processId, else zero.</summary>
        Protected Function _GetDialogBox(ByVal className As String, ByVal windowTitle As String, ByVal processId As Integer) As IntPtr
            Dim hwnd As IntPtr = clsWinApi.FindWindowEx(IntPtr.Zero, IntPtr.Zero, className, windowTitle)
            Do While hwnd <> IntPtr.Zero
                Dim pid As Integer = 0
                clsWinApi.GetWindowThreadProcessId(hwnd, pid)
                If pid = processId Then Return hwnd
                hwnd = clsWinApi.FindWindowEx(IntPtr.Zero, hwnd, className, windowTitle)
            Loop
            Return IntPtr.Zero
        End Function

#End Region

    End Class

End Namespace
