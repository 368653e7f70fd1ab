' Wraps one Excel automation instance for the practice framework: it starts Excel, finds its main
' window handle, opens and closes workbooks, and quits and releases the COM object. _OpenOffice
' must succeed before the other members are used, since they all go through _Excel. CloseFile
' closes every workbook without saving and forces garbage collection so that COM references are
' let go. GetDialogBox first tries the base lookup, then looks for Excel dialog window classes
' within Excel's own process. The property save and restore overrides do nothing beyond a null
' check.
Imports Microsoft.Office.Core
Imports Allevo.Office
Imports Allevo.Windows.Win32

Public Class clsExcelWindow
    Inherits clsOfficeWindow

#Region "プロパティ & フィールド"

    ''' <summary>Excelアプリケーション</summary>
    Private _Excel As Microsoft.Office.Interop.Excel.Application
    ''' <summary>
    ''' Returns Nothing before _OpenOffice runs and after _Release.
    ''' </summary>
    ReadOnly Property App() As Microsoft.Office.Interop.Excel.Application
        Get
            Return _Excel
        End Get
    End Property
    ''' <summary>
    ''' Stays zero if no window matched when Excel was opened, and is reset to zero by _Quit.
    ''' </summary>
    Private _Hwnd As IntPtr = IntPtr.Zero
    Public Overrides ReadOnly Property Hwnd() As IntPtr
        Get
            Return _Hwnd
        End Get
    End Property
    Private Shared ReadOnly _OptionRegKey As String = "Software\Microsoft\Office\14.0\Excel\Options"

#End Region

#Region "終了 (_Quit, _Release)"

    ''' <summary>Excelを終了します。</summary>
    Protected Overrides Sub _Quit()
        ' The handle is cleared before Quit so that Hwnd never reports the window of an instance
        ' being shut down.
        _Hwnd = IntPtr.Zero
        _Excel.Quit()
    End Sub
    ''' <summary>Excelをメモリから解放します。</summary>
    Protected Overrides Function _Release() As Integer
        ' The result of the base _Release for the application object is passed back, and the field
        ' is then cleared so that it is not used again.
        Dim result As Integer = _Release(_Excel)
        _Excel = Nothing
        Return result
    End Function

#End Region

#Region "新規作成 (_OpenOffice)"

    ''' <summary>新しい Excel を開きます。成功であればTrueを返します。</summary>
    Protected Overrides Function _OpenOffice() As Boolean
        Try
            ' CreateObject starts Excel through its ProgID, late-bound, and the result is cast to
            ' the interop type.
            _Excel = CType(CreateObject("Excel.Application"), Microsoft.Office.Interop.Excel.Application)
            _Excel.Visible = True
            Dim hwnds As New List(Of IntPtr)
            ' Windows are matched by the XLMAIN class name and the "Microsoft Excel" title from
            ' clsMos, and the first match is taken.
            _RefreshWindowHandleList(hwnds, clsMos.WindowClassName, clsMos.InnerWindowTitle)
            If hwnds.Count > 0 Then
                _Hwnd = hwnds.Item(0)
            End If
        Catch ex As Exception
            ' Any failure reports False and leaves _Hwnd unchanged.
            Return False
        End Try
        Return True
    End Function

    Public Overrides Function OpenFile(ByVal fileName As String) As Boolean
        Dim result As Boolean = True
        ' A missing file returns False without calling Excel.
        If System.IO.File.Exists(fileName) Then
            Try
                _Excel.Workbooks.Open(fileName)
                ' メッセージバーの非表示
                Dim parent As IntPtr = App.Hwnd
                Dim hwndDesk As IntPtr = clsWinApi.FindWindowEx(parent, IntPtr.Zero, "XLDESK", Nothing)
                If hwndDesk <> IntPtr.Zero Then
                    Dim hwndMessageBar As IntPtr = clsWinApi.GetWindow(hwndDesk, clsWinApi.GetWindowCommands.GW_CHILD)
                    If hwndMessageBar <> IntPtr.Zero Then
                        clsWinApi.PostMessage(hwndDesk, 549, CType(hwndMessageBar, Integer), Nothing)

                    End If
                End If
            Catch ex As Exception
                result = False
            End Try
        Else
            result = False
        End If
        Return result
    End Function

    ''' <summary>開いている全てのブックを閉じます。</summary>
    Public Overrides Function CloseFile() As Boolean
        Dim result As Boolean = True

        Try
            _EndMacro()
            clsCommon.ClipboadClear()
            Dim i As Integer
            ' Count is read once, and Item(1) is closed each time because closing shifts the
            ' remaining workbooks down; with three open, the first workbook is closed three times.
            For i = 1 To _Excel.Workbooks.Count
                Dim wb As Microsoft.Office.Interop.Excel.Workbook = _Excel.Workbooks.Item(1)
                _CanClose = True
                ' False discards unsaved changes, so no save prompt can block the close.
                wb.Close(False)
                _Release(wb)
                wb = Nothing
            Next
            ' Two collect-and-wait rounds let finalizers of released COM wrappers run, including
            ' wrappers freed by the first round.
            GC.Collect()
            GC.WaitForPendingFinalizers()
            GC.Collect()
            GC.WaitForPendingFinalizers()
        Catch ex As Exception
            result = False
        End Try
        Return result
    End Function

    Private Sub _EndMacro()
    End Sub

#End Region

#Region "プライベート: プロパティの退避/復元 (_EscapePropertiesXXX, _RestoreProperties)"

    Protected Overrides Sub _EscapePropertiesBeforeOpen()
    End Sub
    Protected Overrides Sub _EscapePropertiesAfterOpen()
        If IsNothing(_Excel) Then
            Exit Sub
        End If
    End Sub
    Protected Overrides Sub _RestoreProperties()
        If IsNothing(_Excel) Then
            Exit Sub
        End If
    End Sub

#End Region


#Region "ダイアログの補正 (GetDialogBox)"

    Public Overrides Function GetDialogBox() As IntPtr
        Dim result As IntPtr = MyBase.GetDialogBox()
        ' A valid window from the base lookup is returned as is.
        If clsWinApi.IsWindow(result) <> 0 Then Return result

        Dim hwndParent As IntPtr = Me.Hwnd
        If clsWinApi.IsWindow(hwndParent) <> 0 Then
            Try
                Dim pid As Integer = 0
                ' pid receives the id of the process that owns Excel's main window, which limits
                ' the search below to Excel's dialogs.
                Dim threadId As Integer = clsWinApi.GetWindowThreadProcessId(hwndParent, pid)
                ' The two dialog class names are tried in order, and the first valid window found
                ' wins.
                result = _GetDialogBox("bosa_sdm_Microsoft Office Excel 14.0", Nothing, pid)
                If clsWinApi.IsWindow(result) <> 0 Then
                    Return result
                End If
                result = _GetDialogBox("bosa_sdm_XL9", Nothing, pid)
                If clsWinApi.IsWindow(result) <> 0 Then
                    Return result
                End If
            Catch ex As Exception
            End Try
        End If
        ' Zero is returned when Excel's window is invalid, neither class is found, or the search
        ' throws.
        Return IntPtr.Zero
    End Function

#End Region

    Public Sub New()

    End Sub

End Class
