' Stand-in for Excel's object model: no Excel runs here. The application keeps its workbooks,
' windows and application-wide settings in memory; no file content is read or written, but for
' SaveCopyAs, which copies the file as it was opened.
Imports System.Runtime.InteropServices

Namespace Microsoft.Office.Interop.Excel

    ''' <summary>Stand-in for Excel's _Application (Application inherits it, so both casts work).</summary>
    Public Class _Application
        Friend ReadOnly Books As New List(Of Workbook)
        Friend ActiveBook As Workbook
        Private ReadOnly _AutoRecover As New AutoRecover
        Private ReadOnly _CommandBars As New Microsoft.Office.Core.CommandBars

        Public ReadOnly Property Workbooks As Workbooks
            Get
                Return New Workbooks(Me)
            End Get
        End Property

        Public ReadOnly Property ActiveWorkbook As Workbook
            Get
                Return ActiveBook
            End Get
        End Property

        Public ReadOnly Property Worksheets As Sheets
            Get
                Return ActiveBook.Worksheets
            End Get
        End Property

        Public ReadOnly Property Sheets As Sheets
            Get
                Return ActiveBook.Sheets
            End Get
        End Property

        Public ReadOnly Property ActiveWindow As Window
            Get
                If ActiveBook Is Nothing Then Return Nothing
                Return ActiveBook.ActiveWindow
            End Get
        End Property

        ''' <summary>The windows of all open workbooks.</summary>
        Public ReadOnly Property Windows As Windows
            Get
                Return New Windows(Books.SelectMany(Function(b) b.WindowList).ToList())
            End Get
        End Property

        ''' <summary>The active window's selection on its active sheet (A1 when nothing was selected).</summary>
        Public ReadOnly Property Selection As Object
            Get
                Dim w = ActiveWindow
                Return w.SheetBag(w.ActiveSheet).GetP("Selection", w.ActiveSheet.Range("A1"))
            End Get
        End Property

        Public Property SheetsInNewWorkbook As Integer = 3
        Public Property DisplayFullScreen As Boolean
        Public Property DisplayCommentIndicator As XlCommentDisplayMode = XlCommentDisplayMode.xlCommentIndicatorOnly
        Public Property StandardFontSize As Double = 11
        Public Property Visible As Boolean
        ''' <summary>
        ''' Hwnd is fixed at 0 in this stub, unlike Excel, where it gives the handle of the
        ''' application's main window.
        ''' </summary>
        Public ReadOnly Property Hwnd As Integer = 0

        Public ReadOnly Property AutoRecover As AutoRecover
            Get
                Return _AutoRecover
            End Get
        End Property

        Public ReadOnly Property CommandBars As Microsoft.Office.Core.CommandBars
            Get
                Return _CommandBars
            End Get
        End Property

        ''' <summary>Ends the application: every workbook is let go.</summary>
        Public Sub Quit()
            Books.Clear()
            ActiveBook = Nothing
        End Sub
    End Class

    ''' <summary>Stand-in for Excel's Application; CreateObject("Excel.Application") makes it.</summary>
    <ProgId("Excel.Application")>
    Public Class Application
        Inherits _Application
    End Class

    ''' <summary>Stand-in for Excel's Workbooks.</summary>
    Public Class Workbooks
        Implements IEnumerable
        Private ReadOnly App As _Application
        Friend Sub New(app As _Application)
            Me.App = app
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return App.Books.Count
            End Get
        End Property

        ''' <summary>By position (from 1) or by name; a missing one throws.</summary>
        Default Public ReadOnly Property Item(Index As Object) As Workbook
            Get
                If TypeOf Index Is String Then Return App.Books.First(Function(b) String.Equals(b.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
                Return App.Books(CInt(Index) - 1)
            End Get
        End Property

        ''' <summary>
        ''' Open neither checks nor reads the file here, so a missing path still gives a workbook
        ''' with one blank sheet; Excel throws for a missing file and loads the sheets the file
        ''' holds.
        ''' </summary>
        Public Function Open(Filename As String) As Workbook
            Dim wb As New Workbook(App, IO.Path.GetFullPath(Filename), 1)
            Return wb
        End Function

        ''' <summary>
        ''' Template is ignored in this stub, unlike Excel, which bases the new workbook on the
        ''' given template or file.
        ''' </summary>
        Public Function Add(Optional Template As Object = Nothing) As Workbook
            Dim n = App.Books.Count + 1
            Return New Workbook(App, "Book" & n, App.SheetsInNewWorkbook)
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return App.Books.ToList().GetEnumerator()
        End Function
    End Class

    ''' <summary>Stand-in for Excel's Workbook.</summary>
    Public Class Workbook
        Friend ReadOnly App As _Application
        Friend ReadOnly SheetList As New List(Of Object)
        Friend ReadOnly WindowList As New List(Of Window)
        Friend ActiveWindow As Window
        Friend NameList As New List(Of Name)
        Friend ReadOnly StyleList As New List(Of Style) From {New Style("標準")}
        Friend ReadOnly ViewList As New List(Of CustomView)
        Private ReadOnly _Builtin As New Microsoft.Office.Core.DocumentProperties(True)
        Private ReadOnly _Custom As New Microsoft.Office.Core.DocumentProperties(False)
        Private _SheetNumber As Integer
        ''' <summary>The file as it was opened, which SaveCopyAs copies.</summary>
        Private ReadOnly _Source As String

        Friend Sub New(app As _Application, fullName As String, sheetCount As Integer)
            Me.App = app
            If IO.Path.IsPathRooted(fullName) Then _Source = fullName
            Me.FullName = fullName
            For i = 1 To sheetCount
                Sheets.Add(After:=SheetAt(SheetList.Count))
            Next
            WindowList.Add(New Window(Me))
            ActiveWindow = WindowList(0)
            ActiveWindow.ActiveSheet = SheetList(0)
            app.Books.Add(Me)
            app.ActiveBook = Me
        End Sub

        Friend Function NextSheetName(prefix As String) As String
            _SheetNumber += 1
            Return prefix & _SheetNumber
        End Function

        Friend Function SheetAt(i As Integer) As Object
            If i < 1 OrElse i > SheetList.Count Then Return Nothing
            Return SheetList(i - 1)
        End Function

        Public ReadOnly Property FullName As String
        Public ReadOnly Property Name As String
            Get
                Return IO.Path.GetFileName(FullName)
            End Get
        End Property
        Public ReadOnly Property Path As String
            Get
                Return If(IO.Path.GetDirectoryName(FullName), "")
            End Get
        End Property

        Public ReadOnly Property Sheets As Sheets
            Get
                Return New Sheets(Me, 0)
            End Get
        End Property

        Public ReadOnly Property Worksheets As Sheets
            Get
                Return New Sheets(Me, 1)
            End Get
        End Property

        Public ReadOnly Property Charts As Sheets
            Get
                Return New Sheets(Me, 2)
            End Get
        End Property

        Public ReadOnly Property ActiveSheet As Object
            Get
                Return ActiveWindow.ActiveSheet
            End Get
        End Property

        Public ReadOnly Property Names As Names
            Get
                Return New Names(Me)
            End Get
        End Property

        Public ReadOnly Property Styles As Styles
            Get
                Return New Styles(StyleList)
            End Get
        End Property

        Public ReadOnly Property CustomViews As CustomViews
            Get
                Return New CustomViews(Me)
            End Get
        End Property

        Public ReadOnly Property Windows As Windows
            Get
                Return New Windows(WindowList)
            End Get
        End Property

        Public ReadOnly Property BuiltinDocumentProperties As Object
            Get
                Return _Builtin
            End Get
        End Property

        Public ReadOnly Property CustomDocumentProperties As Object
            Get
                Return _Custom
            End Get
        End Property

        Public ReadOnly Property DocumentInspectors As Microsoft.Office.Core.DocumentInspectors
            Get
                Return New Microsoft.Office.Core.DocumentInspectors(Me)
            End Get
        End Property

        ''' <summary>Opens a second window on this workbook.</summary>
        Public Function NewWindow() As Window
            Dim w As New Window(Me)
            w.ActiveSheet = ActiveSheet
            WindowList.Add(w)
            ActiveWindow = w
            Return w
        End Function

        Public Sub Activate()
            App.ActiveBook = Me
        End Sub

        ''' <summary>
        ''' SaveAs only changes FullName here: it writes no file and ignores FileFormat, unlike
        ''' Excel, which saves the workbook to disk in the given format.
        ''' </summary>
        Public Sub SaveAs(Optional Filename As Object = Nothing, Optional FileFormat As Object = Nothing)
            _FullName = IO.Path.GetFullPath(CStr(Filename))
        End Sub

        ''' <summary>Writes the workbook's file as it was opened.</summary>
        Public Sub SaveCopyAs(Optional Filename As Object = Nothing)
            IO.File.Copy(_Source, CStr(Filename), True)
        End Sub

        ''' <summary>
        ''' SaveChanges is ignored and nothing is saved, unlike Excel, which saves the workbook
        ''' before closing when SaveChanges is True.
        ''' </summary>
        Public Sub Close(Optional SaveChanges As Object = Nothing)
            App.Books.Remove(Me)
            If App.ActiveBook Is Me Then App.ActiveBook = App.Books.LastOrDefault()
        End Sub
    End Class

    ''' <summary>Stand-in for Excel's Sheets (also Workbook.Worksheets and Workbook.Charts).</summary>
    Public Class Sheets
        Implements IEnumerable
        Private ReadOnly Book As Workbook
        ''' <summary>0: all sheets, 1: worksheets only, 2: chart sheets only.</summary>
        Private ReadOnly Kind As Integer
        Friend Sub New(book As Workbook, kind As Integer)
            Me.Book = book
            Me.Kind = kind
        End Sub

        Private Function List() As List(Of Object)
            Return Book.SheetList.Where(Function(s) Kind = 0 OrElse (Kind = 1) = (TypeOf s Is _Worksheet)).ToList()
        End Function

        ''' <summary>By position (from 1) or by name; a missing one throws.</summary>
        Default Public ReadOnly Property Item(Index As Object) As Object
            Get
                If TypeOf Index Is String Then Return List().First(Function(s) String.Equals(CStr(s.Name), CStr(Index), StringComparison.OrdinalIgnoreCase))
                Return List()(CInt(Index) - 1)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return List().Count
            End Get
        End Property

        ''' <summary>Adds a worksheet (a chart sheet on Workbook.Charts) before or after a sheet, else before the active one.</summary>
        Public Function Add(Optional Before As Object = Nothing, Optional After As Object = Nothing) As Object
            Dim sheet As Object
            If Kind = 2 Then
                sheet = New Chart(Book, Book.NextSheetName("Chart"))
            Else
                sheet = New Worksheet(Book, Book.NextSheetName("Sheet"))
            End If
            Dim i As Integer
            If After IsNot Nothing Then
                i = Book.SheetList.IndexOf(After) + 1
            ElseIf Before IsNot Nothing Then
                i = Book.SheetList.IndexOf(Before)
            ElseIf Book.ActiveWindow IsNot Nothing Then
                i = Book.SheetList.IndexOf(Book.ActiveSheet)
            End If
            Book.SheetList.Insert(i, sheet)
            Return sheet
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List().GetEnumerator()
        End Function
    End Class

End Namespace
