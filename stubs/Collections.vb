' Stand-in for Excel's object model: no Excel runs here. Collections, windows, styles, charts
' and filters; an index past the end or a missing name throws, as in Excel.
Namespace Microsoft.Office.Interop.Excel

    ''' <summary>Stand-in for Excel's Window: its view settings belong to the sheet it shows.</summary>
    Public Class Window
        Friend ReadOnly Book As Workbook
        Private ReadOnly PerSheet As New Dictionary(Of Object, Bag)
        Private _Caption As Object
        Friend Sub New(book As Workbook)
            Me.Book = book
        End Sub

        Friend Function SheetBag(sheet As Object) As Bag
            If Not PerSheet.ContainsKey(sheet) Then PerSheet(sheet) = New Bag
            Return PerSheet(sheet)
        End Function

        Friend Sub RestoreSheetBag(sheet As Object, b As Bag)
            PerSheet(sheet) = b.Clone()
        End Sub

        Private ReadOnly Property V As Link
            Get
                Return SheetBag(ActiveSheet).Link()
            End Get
        End Property

        Public Property ActiveSheet As Object

        ''' <summary>The file name; with a second window on the book, "name:1" and "name:2".</summary>
        Public Property Caption As Object
            Get
                If _Caption IsNot Nothing Then Return _Caption
                If Book.WindowList.Count = 1 Then Return Book.Name
                Return Book.Name & ":" & (Book.WindowList.IndexOf(Me) + 1)
            End Get
            Set(value As Object)
                _Caption = value
            End Set
        End Property

        Public Property Left As Double
        Public Property Top As Double
        Public Property Width As Double = 500
        Public Property Height As Double = 300
        Public Property SplitRow As Integer
            Get
                Return V.G("SplitRow", 0)
            End Get
            Set(value As Integer)
                V.S("SplitRow", value)
            End Set
        End Property
        Public Property SplitColumn As Integer
            Get
                Return V.G("SplitColumn", 0)
            End Get
            Set(value As Integer)
                V.S("SplitColumn", value)
            End Set
        End Property
        Public Property FreezePanes As Boolean
            Get
                Return V.G("FreezePanes", False)
            End Get
            Set(value As Boolean)
                V.S("FreezePanes", value)
            End Set
        End Property
        Public Property View As XlWindowView
            Get
                Return V.G("View", XlWindowView.xlNormalView)
            End Get
            Set(value As XlWindowView)
                V.S("View", value)
            End Set
        End Property
        Public Property Zoom As Object
            Get
                Return V.G("Zoom", 100)
            End Get
            Set(value As Object)
                V.S("Zoom", value)
            End Set
        End Property
        Public Property DisplayGridlines As Boolean
            Get
                Return V.G("DisplayGridlines", True)
            End Get
            Set(value As Boolean)
                V.S("DisplayGridlines", value)
            End Set
        End Property
        Public Property GridlineColor As Integer
            Get
                Return V.G("GridlineColor", 12632256)
            End Get
            Set(value As Integer)
                V.S("GridlineColor", value)
            End Set
        End Property

        Public ReadOnly Property Panes As Panes
            Get
                Return New Panes(Me, SheetBag(ActiveSheet))
            End Get
        End Property

        Public Sub Activate()
            Book.ActiveWindow = Me
            Book.Activate()
        End Sub
    End Class

    ''' <summary>Stand-in for Excel's Panes: one pane, two with one split line, four with both.</summary>
    Public Class Panes
        Private ReadOnly W As Window, B As Bag
        Friend Sub New(w As Window, b As Bag)
            Me.W = w
            Me.B = b
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Dim n = If(W.SplitRow > 0, 2, 1) * If(W.SplitColumn > 0, 2, 1)
                Return n
            End Get
        End Property
        Default Public ReadOnly Property Item(Index As Integer) As Pane
            Get
                If Index < 1 OrElse Index > Count Then Throw New ArgumentOutOfRangeException("Index")
                If B.GetP("Pane" & Index, Nothing) Is Nothing Then B.SetP("Pane" & Index, New Pane)
                Return B.GetP("Pane" & Index, Nothing)
            End Get
        End Property
    End Class

    ''' <summary>Stand-in for Excel's Windows.</summary>
    Public Class Windows
        Implements IEnumerable
        Private ReadOnly List As List(Of Window)
        Friend Sub New(list As List(Of Window))
            Me.List = list
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(Index As Object) As Window
            Get
                ' Only a number works as the index here, so a caption throws, unlike Excel, which
                ' also finds a window by its caption.
                Return List(CInt(Index) - 1)
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.ToList().GetEnumerator()
        End Function
    End Class

    ''' <summary>Stand-in for Excel's Names.</summary>
    Public Class Names
        Implements IEnumerable
        Private ReadOnly Book As Workbook
        Friend Sub New(book As Workbook)
            Me.Book = book
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return Book.NameList.Count
            End Get
        End Property
        Public Function Item(Optional Index As Object = Nothing) As Name
            If TypeOf Index Is String Then Return Book.NameList.First(Function(n) String.Equals(n.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
            Return Book.NameList(CInt(Index) - 1)
        End Function
        Public Function Add(Name As String, RefersTo As Object) As Name
            Dim n As New Name With {.Name = Name, .NameLocal = Name, .Value = CStr(RefersTo)}
            ' A name that already exists gets a second entry here, unlike Excel, where adding an
            ' existing name redefines it.
            Book.NameList.Add(n)
            Return n
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Book.NameList.ToList().GetEnumerator()
        End Function
    End Class

    ''' <summary>Stand-in for Excel's Styles.</summary>
    Public Class Styles
        Private ReadOnly List As List(Of Style)
        Friend Sub New(list As List(Of Style))
            Me.List = list
        End Sub
        Default Public ReadOnly Property Item(Index As Object) As Style
            Get
                Return List.First(Function(s) s.Name = CStr(Index))
            End Get
        End Property
        Public Function Add(Name As String) As Style
            Dim s As New Style(Name)
            List.Add(s)
            Return s
        End Function
    End Class

    ''' <summary>Stand-in for Excel's Style.</summary>
    Public Class Style
        Private ReadOnly B As New Bag
        Friend Sub New(name As String)
            Me.Name = name
        End Sub
        Public ReadOnly Property Name As String
        Public Property NumberFormat As String = "G/標準"
        Public Property HorizontalAlignment As XlHAlign = XlHAlign.xlHAlignGeneral
        Public Property VerticalAlignment As XlVAlign = XlVAlign.xlVAlignCenter
        Public Property Locked As Boolean = True
        Public Property IncludeAlignment As Boolean = True
        Public Property IncludeBorder As Boolean = True
        Public Property IncludeFont As Boolean = True
        Public Property IncludeNumber As Boolean = True
        Public Property IncludePatterns As Boolean = True
        Public Property IncludeProtection As Boolean = True
        Public ReadOnly Property Font As Font
            Get
                Return New Font(B.Link("Font."))
            End Get
        End Property
        Public ReadOnly Property Interior As Interior
            Get
                Return New Interior(B.Link("Interior."))
            End Get
        End Property
        Public ReadOnly Property Borders As Borders
            Get
                Return New Borders(B.Link())
            End Get
        End Property
    End Class

    ''' <summary>Stand-in for Excel's Shapes, in the order they were added.</summary>
    Public Class Shapes
        Implements IEnumerable
        Private ReadOnly List As New List(Of Shape)
        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property
        Public Function Item(Index As Object) As Shape
            If TypeOf Index Is String Then Return List.First(Function(s) s.Name = CStr(Index))
            Return List(CInt(Index) - 1)
        End Function
        Public Function Range(Index As Object) As ShapeRange
            Return New ShapeRange(Item(Index))
        End Function
        Private Function Add(s As Shape, left As Single, top As Single, width As Single, height As Single) As Shape
            s.Left = left
            s.Top = top
            s.Width = width
            s.Height = height
            ' A new shape's default name is "Shape " plus the new count, unlike Excel, which names
            ' a shape after its kind, as in "Chart 1".
            If s.Name = "" Then s.Name = "Shape " & (List.Count + 1)
            List.Add(s)
            Return s
        End Function
        Public Function AddShape(Type As Microsoft.Office.Core.MsoAutoShapeType, Left As Single, Top As Single, Width As Single, Height As Single) As Shape
            Return Add(New Shape With {.AutoShapeType = Type}, Left, Top, Width, Height)
        End Function
        Public Function AddChart(Optional XlChartType As Object = Nothing, Optional Left As Object = 0, Optional Top As Object = 0, Optional Width As Object = 360, Optional Height As Object = 216) As Shape
            Dim c As New Chart(Nothing, "")
            If XlChartType IsNot Nothing Then c.ChartType = XlChartType
            Dim s As New Shape With {.Type = CType(3, Microsoft.Office.Core.MsoShapeType), .Chart = c}
            s.OLEFormat.Object = New ChartObject With {.Chart = c, .Width = Width, .Height = Height, .ShapeRange = New ShapeRange(s)}
            Return Add(s, Left, Top, Width, Height)
        End Function
        Public Function AddPicture(Filename As String, LinkToFile As Object, SaveWithDocument As Object, Left As Single, Top As Single, Width As Single, Height As Single) As Shape
            ' Filename is never read, so a missing file does not throw here, unlike Excel, which
            ' fails when it can't load the picture.
            Return Add(New Shape With {.Type = CType(13, Microsoft.Office.Core.MsoShapeType)}, Left, Top, Width, Height)
        End Function
        Public Function AddSmartArt(Layout As Microsoft.Office.Core.SmartArtLayout, Optional Left As Object = 0, Optional Top As Object = 0, Optional Width As Object = 300, Optional Height As Object = 200) As Shape
            Dim art As New Microsoft.Office.Core.SmartArt
            art.Layout = Layout
            Return Add(New Shape With {.Type = Microsoft.Office.Core.MsoShapeType.msoSmartArt, .SmartArt = art}, Left, Top, Width, Height)
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.ToList().GetEnumerator()
        End Function
    End Class

    ''' <summary>Stand-in for Excel's Hyperlinks: the links of the range's cells.</summary>
    Public Class Hyperlinks
        Private ReadOnly R As Range
        Friend Sub New(r As Range)
            Me.R = r
        End Sub
        Private Function List() As List(Of Hyperlink)
            Return R.CellList().Select(Function(rc) CType(R.Sheet.CellBag(rc(0), rc(1), False).GetP("Hyperlink", Nothing), Hyperlink)).Where(Function(h) h IsNot Nothing).ToList()
        End Function
        Public ReadOnly Property Count As Integer
            Get
                Return List().Count
            End Get
        End Property
        Default Public ReadOnly Property Item(Index As Object) As Hyperlink
            Get
                Return List()(CInt(Index) - 1)
            End Get
        End Property
        Public Function Add(Anchor As Object, Address As String, Optional SubAddress As Object = Nothing, Optional ScreenTip As Object = Nothing, Optional TextToDisplay As Object = Nothing) As Object
            ' Only one cell of the anchor gets the link, and TextToDisplay is never read. Excel
            ' links the whole anchor range and shows that text in it.
            Dim a = CType(Anchor, Range).Areas(0)
            Dim h As New Hyperlink With {.Address = Address, .SubAddress = If(SubAddress Is Nothing, "", CStr(SubAddress)), .ScreenTip = CStr(ScreenTip)}
            R.Sheet.CellBag(a(0), a(1), True).SetP("Hyperlink", h)
            Return h
        End Function
    End Class

    ''' <summary>Stand-in for Excel's FormatConditions: every rule whose range touches this one.</summary>
    Public Class FormatConditions
        Implements IEnumerable
        Private ReadOnly R As Range
        Friend Sub New(r As Range)
            Me.R = r
        End Sub
        Private Function List() As List(Of Object)
            Return R.Sheet.Rules.Where(Function(f) CType(f.AppliesTo, Range).Touches(R)).ToList()
        End Function
        Public ReadOnly Property Count As Integer
            Get
                Return List().Count
            End Get
        End Property
        Default Public ReadOnly Property Item(Index As Object) As Object
            Get
                Return List()(CInt(Index) - 1)
            End Get
        End Property
        Private Function Keep(rule As Object) As Object
            rule.AppliesTo = R
            R.Sheet.Rules.Add(rule)
            Return rule
        End Function
        Public Function Add(Type As XlFormatConditionType, Optional [Operator] As Object = Nothing, Optional Formula1 As Object = Nothing, Optional Formula2 As Object = Nothing) As Object
            ' Formula2 is never read, so a between or not-between rule keeps only its lower bound,
            ' unlike Excel, which uses Formula2 as the upper one.
            Return Keep(New FormatCondition With {.Type = Type, .Operator = If([Operator] Is Nothing, 0, CInt([Operator])), .Formula1 = CStr(Formula1)})
        End Function
        Public Function AddDatabar() As Object
            Return Keep(New Databar)
        End Function
        Public Function AddIconSetCondition() As Object
            Return Keep(New IconSetCondition)
        End Function
        Public Function AddAboveAverage() As Object
            Return Keep(New AboveAverage)
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List().GetEnumerator()
        End Function
    End Class

    ''' <summary>Stand-in for Excel's IconCriteria.</summary>
    Public Class IconCriteria
        ''' <summary>
        ''' There are always five criteria here, whatever the icon set, unlike Excel, where the
        ''' count matches the set's number of icons, so indexes 4 and 5 fail on a three-icon set.
        ''' </summary>
        Private ReadOnly List As New List(Of IconCriterion) From {New IconCriterion, New IconCriterion, New IconCriterion, New IconCriterion, New IconCriterion}
        Default Public ReadOnly Property Item(Index As Object) As IconCriterion
            Get
                Return List(CInt(Index) - 1)
            End Get
        End Property
    End Class

    ''' <summary>Stand-in for Excel's SparklineGroups: every group drawn in a cell of this range.</summary>
    Public Class SparklineGroups
        Private ReadOnly R As Range
        Friend Sub New(r As Range)
            Me.R = r
        End Sub
        Private Function List() As List(Of SparklineGroup)
            Return R.Sheet.Sparks.Where(Function(g) g.Location.Touches(R)).ToList()
        End Function
        Public ReadOnly Property Count As Integer
            Get
                Return List().Count
            End Get
        End Property
        Default Public ReadOnly Property Item(Index As Object) As SparklineGroup
            Get
                Return List()(CInt(Index) - 1)
            End Get
        End Property
        Public Function Add(Type As XlSparkType, SourceData As String) As SparklineGroup
            Dim g As New SparklineGroup With {.Type = Type, .SourceData = SourceData, .Location = R}
            R.Sheet.Sparks.Add(g)
            Return g
        End Function
    End Class

    ''' <summary>Stand-in for Excel's HPageBreaks.</summary>
    Public Class HPageBreaks
        Private ReadOnly List As New List(Of HPageBreak)
        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(Index As Object) As HPageBreak
            Get
                Return List(CInt(Index) - 1)
            End Get
        End Property
        Public Function Add(Before As Object) As HPageBreak
            Dim b As New HPageBreak(CType(Before, Range))
            List.Add(b)
            Return b
        End Function
    End Class

    ''' <summary>Stand-in for Excel's VPageBreaks.</summary>
    Public Class VPageBreaks
        Private ReadOnly List As New List(Of VPageBreak)
        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(Index As Object) As VPageBreak
            Get
                Return List(CInt(Index) - 1)
            End Get
        End Property
        Public Function Add(Before As Object) As VPageBreak
            Dim b As New VPageBreak With {.Location = CType(Before, Range)}
            List.Add(b)
            Return b
        End Function
    End Class

    ''' <summary>Stand-in for Excel's CustomViews.</summary>
    Public Class CustomViews
        Private ReadOnly Book As Workbook
        Friend Sub New(book As Workbook)
            Me.Book = book
        End Sub
        Default Public ReadOnly Property Item(ViewName As Object) As CustomView
            Get
                Return Book.ViewList.First(Function(v) v.Name = CStr(ViewName))
            End Get
        End Property
        ''' <summary>Snapshots the active sheet and its view, and with RowColSettings the hidden rows, columns and filters.</summary>
        Public Function Add(ViewName As String, Optional PrintSettings As Object = Nothing, Optional RowColSettings As Object = Nothing) As CustomView
            ' PrintSettings is never read here, unlike Excel, where a custom view also keeps the
            ' print settings unless that argument is False.
            Dim v As New CustomView(Book, ViewName, RowColSettings Is Nothing OrElse TypeOf RowColSettings Is System.Reflection.Missing OrElse CBool(RowColSettings))
            Book.ViewList.RemoveAll(Function(x) x.Name = ViewName)
            Book.ViewList.Add(v)
            Return v
        End Function
    End Class

    ''' <summary>Stand-in for Excel's CustomView.</summary>
    Public Class CustomView
        Private ReadOnly Book As Workbook
        Private ReadOnly Sheet As Object
        Private ReadOnly View As Bag
        Private ReadOnly Lines As New List(Of Object())
        Friend Sub New(book As Workbook, name As String, rowCol As Boolean)
            Me.Book = book
            Me.Name = name
            RowColSettings = rowCol
            Sheet = book.ActiveSheet
            View = book.ActiveWindow.SheetBag(Sheet).Clone()
            If rowCol Then
                For Each ws In book.SheetList.OfType(Of _Worksheet)()
                    Lines.Add(New Object() {ws, CloneLines(ws.RowBags), CloneLines(ws.ColBags), ws.AutoFilterStore?.Clone()})
                Next
            End If
        End Sub
        Private Shared Function CloneLines(d As Dictionary(Of Integer, Bag)) As Dictionary(Of Integer, Bag)
            Return d.ToDictionary(Function(kv) kv.Key, Function(kv) kv.Value.Clone())
        End Function
        Private Shared Sub Refill(target As Dictionary(Of Integer, Bag), source As Dictionary(Of Integer, Bag))
            target.Clear()
            For Each kv In CloneLines(source)
                target(kv.Key) = kv.Value
            Next
        End Sub
        Public ReadOnly Property Name As String
        Public ReadOnly Property RowColSettings As Boolean
        Public Sub Show()
            Book.ActiveWindow.ActiveSheet = Sheet
            Book.ActiveWindow.RestoreSheetBag(Sheet, View)
            For Each l In Lines
                Dim ws = CType(l(0), _Worksheet)
                Refill(ws.RowBags, l(1))
                Refill(ws.ColBags, l(2))
                ws.AutoFilterStore = If(l(3) Is Nothing, Nothing, CType(l(3), AutoFilter).Clone())
            Next
        End Sub
        Public Sub Delete()
            Book.ViewList.Remove(Me)
        End Sub
    End Class

    ''' <summary>Stand-in for Excel's AutoFilter.</summary>
    Public Class AutoFilter
        Private ReadOnly List As New Dictionary(Of Integer, Filter)
        Friend Sub New(range As Range)
            Me.Range = range
        End Sub
        Friend Function Clone() As AutoFilter
            Dim a As New AutoFilter(Range)
            For Each kv In List
                Dim f = kv.Value
                a.List(kv.Key) = New Filter With {.On = f.On, .Count = f.Count, .Criteria1 = f.Criteria1, .Criteria2 = f.Criteria2, .Operator = f.Operator}
            Next
            Return a
        End Function
        Public ReadOnly Property Range As Range
        Public ReadOnly Property FilterMode As Boolean
            Get
                Return List.Values.Any(Function(f) f.On)
            End Get
        End Property
        Public ReadOnly Property Filters As Filters
            Get
                Return New Filters(Me)
            End Get
        End Property
        Friend Function FilterAt(i As Integer) As Filter
            If i < 1 OrElse i > Range.Columns.Count Then Throw New ArgumentOutOfRangeException("Index")
            If Not List.ContainsKey(i) Then List(i) = New Filter
            Return List(i)
        End Function
    End Class

    ''' <summary>Stand-in for Excel's Filters, indexed from the filter range's first column.</summary>
    Public Class Filters
        Private ReadOnly A As AutoFilter
        Friend Sub New(a As AutoFilter)
            Me.A = a
        End Sub
        Default Public ReadOnly Property Item(Index As Integer) As Filter
            Get
                Return A.FilterAt(Index)
            End Get
        End Property
    End Class

    ''' <summary>Stand-in for Excel's ListObjects.</summary>
    Public Class ListObjects
        Friend ReadOnly Items As New List(Of ListObject)
        Default Public ReadOnly Property Item(Index As Object) As ListObject
            Get
                ' Only a number works as the index here, unlike Excel, which also takes the
                ' table's name.
                Return Items(CInt(Index) - 1)
            End Get
        End Property
        Public Function Add(Optional SourceType As Object = Nothing, Optional Source As Object = Nothing) As ListObject
            ' SourceType is never read, and an omitted Source leaves Range as Nothing, unlike
            ' Excel, which then picks a range itself.
            Dim lo As New ListObject(CType(Source, Range))
            Items.Add(lo)
            Return lo
        End Function
    End Class

    ''' <summary>Stand-in for Excel's ListObject (a table).</summary>
    Public Class ListObject
        Friend Sub New(range As Range)
            Me.Range = range
            AutoFilter = New AutoFilter(range)
        End Sub
        Public ReadOnly Property Range As Range
        Public ReadOnly Property AutoFilter As AutoFilter
    End Class

    ''' <summary>Stand-in for Excel's _Chart: a chart sheet or an embedded chart.</summary>
    Public Class _Chart
        Friend ReadOnly Parent As Workbook
        Private ReadOnly _Series As New SeriesCollection
        Private ReadOnly _Legend As New Legend
        Private ReadOnly _PlotArea As New PlotArea
        Friend Sub New(book As Workbook, name As String)
            Parent = book
            Me.Name = name
        End Sub
        Public Property Name As String
        Public Property Visible As XlSheetVisibility = XlSheetVisibility.xlSheetVisible
        Public ReadOnly Property Index As Integer
            Get
                Return Parent.SheetList.IndexOf(Me) + 1
            End Get
        End Property
        Public ReadOnly Property [Next] As Object
            Get
                Return Parent.SheetAt(Index + 1)
            End Get
        End Property
        Public ReadOnly Property Previous As Object
            Get
                Return Parent.SheetAt(Index - 1)
            End Get
        End Property
        Public Sub Activate()
            Parent.Activate()
            Parent.ActiveWindow.ActiveSheet = Me
        End Sub
        Public Property ChartType As XlChartType = CType(51, XlChartType)
        ''' <summary>The collection, or with an index one series.</summary>
        Public Function SeriesCollection(Optional Index As Object = Nothing) As Object
            If Index Is Nothing Then Return _Series
            Return _Series.Item(Index)
        End Function
        Public Property HasLegend As Boolean = True
        Public Property HasTitle As Boolean
        Public Property HasDataTable As Boolean
        Public Property ChartStyle As Object = 2
        Public ReadOnly Property Legend As Legend
            Get
                Return _Legend
            End Get
        End Property
        Public ReadOnly Property PlotArea As PlotArea
            Get
                Return _PlotArea
            End Get
        End Property
    End Class

    ''' <summary>Stand-in for Excel's Chart.</summary>
    Public Class Chart
        Inherits _Chart
        Friend Sub New(book As Workbook, name As String)
            MyBase.New(book, name)
        End Sub
    End Class

    ''' <summary>Stand-in for Excel's SeriesCollection.</summary>
    Public Class SeriesCollection
        Private ReadOnly List As New List(Of Series)
        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property
        Public Function Item(Index As Object) As Series
            ' Only a number works as the index here, unlike Excel, which also finds a series by
            ' its name.
            Return List(CInt(Index) - 1)
        End Function
        Public Function NewSeries() As Series
            Dim s As New Series
            List.Add(s)
            Return s
        End Function
    End Class

End Namespace
