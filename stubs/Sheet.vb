' Stand-in for Excel's object model: no Excel runs here. A worksheet keeps its cells, row and
' column settings, borders, rules, sparklines, shapes and filters in memory.
Namespace Microsoft.Office.Interop.Excel

    ''' <summary>Stand-in for Excel's _Worksheet (Worksheet inherits it, so both casts work).</summary>
    Public Class _Worksheet
        Friend ReadOnly Parent As Workbook
        Friend ReadOnly CellBags As New Dictionary(Of Long, Bag)
        Friend ReadOnly RowBags As New Dictionary(Of Integer, Bag)
        Friend ReadOnly ColBags As New Dictionary(Of Integer, Bag)
        Friend ReadOnly Edges As New Dictionary(Of String, Bag)
        Friend ReadOnly Rules As New List(Of Object)
        Friend ReadOnly Sparks As New List(Of SparklineGroup)
        Friend AutoFilterStore As AutoFilter
        Friend MaxUsedRow As Integer = 1, MaxUsedCol As Integer = 1
        Private MinUsedRow As Integer = Integer.MaxValue, MinUsedCol As Integer = Integer.MaxValue
        Private ReadOnly _Shapes As New Shapes
        Private ReadOnly _PageSetup As New PageSetup
        Private ReadOnly _Tab As New Tab
        Private ReadOnly _HPageBreaks As New HPageBreaks
        Private ReadOnly _VPageBreaks As New VPageBreaks
        Private ReadOnly _ListObjects As New ListObjects

        Friend Sub New(book As Workbook, name As String)
            Parent = book
            Me.Name = name
        End Sub

        Friend Function CellBag(r As Integer, c As Integer, create As Boolean) As Bag
            Dim key = CLng(r) * 100000 + c
            Dim b As Bag = Nothing
            If CellBags.TryGetValue(key, b) Then Return b
            b = New Bag
            If create Then
                CellBags(key) = b
                MinUsedRow = Math.Min(MinUsedRow, r)
                MinUsedCol = Math.Min(MinUsedCol, c)
                MaxUsedRow = Math.Max(MaxUsedRow, r)
                MaxUsedCol = Math.Max(MaxUsedCol, c)
            End If
            Return b
        End Function

        ''' <summary>
        ''' A border property over several edges: the common value, else Null (DBNull). An edge is
        ''' shared by the cells on both sides; own reads only the edges set from side ("A": the cell
        ''' above or left of the line, "B": below or right), as a cell's own border format.
        ''' </summary>
        Friend Function EdgeLink(keys As List(Of String), side As String, own As Boolean) As Link
            Return New Link(Function(k, d)
                                Dim vals = keys.Select(Function(e) If(Edges.ContainsKey(e) AndAlso (Not own OrElse side Is Nothing OrElse CBool(Edges(e).GetP("Own" & side, False))), Edges(e).GetP(k, d), d)).Distinct().ToList()
                                If vals.Count = 0 Then Return d
                                Return If(vals.Count = 1, vals(0), DBNull.Value)
                            End Function,
                            Sub(k, v)
                                For Each e In keys
                                    If Not Edges.ContainsKey(e) Then Edges(e) = New Bag
                                    Edges(e).SetP(k, v)
                                    For Each flag In If(side Is Nothing, {"A", "B"}, {side})
                                        Edges(e).SetP("Own" & flag, True)
                                    Next
                                Next
                            End Sub, "")
        End Function

        Public Property Name As String

        ''' <summary>
        ''' Only one address argument is taken, while Excel's Worksheet.Range also accepts a second
        ''' corner, Cell2.
        ''' </summary>
        Public Function Range(Cell1 As Object) As Range
            Return New Range(Me, A1.Parse(CStr(Cell1)))
        End Function

        Public ReadOnly Property Cells As Range
            Get
                Return Range("A1:" & A1.ColName(A1.MaxCol) & A1.MaxRow)
            End Get
        End Property

        Public ReadOnly Property Columns As Range
            Get
                Return Cells.Columns
            End Get
        End Property

        Public ReadOnly Property Rows As Range
            Get
                Return Cells.Rows
            End Get
        End Property

        Public ReadOnly Property UsedRange As Range
            Get
                If CellBags.Count = 0 Then Return Range("A1")
                Return New Range(Me, New List(Of Integer()) From {New Integer() {MinUsedRow, MinUsedCol, MaxUsedRow, MaxUsedCol}})
            End Get
        End Property

        Public ReadOnly Property Shapes As Shapes
            Get
                Return _Shapes
            End Get
        End Property

        Public ReadOnly Property Comments As Comments
            Get
                Return New Comments(CellBags.Values.Where(Function(b) b.GetP("Comment", Nothing) IsNot Nothing).Count())
            End Get
        End Property

        Public ReadOnly Property PageSetup As PageSetup
            Get
                Return _PageSetup
            End Get
        End Property

        Public ReadOnly Property Tab As Tab
            Get
                Return _Tab
            End Get
        End Property

        Public ReadOnly Property HPageBreaks As HPageBreaks
            Get
                Return _HPageBreaks
            End Get
        End Property

        Public ReadOnly Property VPageBreaks As VPageBreaks
            Get
                Return _VPageBreaks
            End Get
        End Property

        Public ReadOnly Property ListObjects As ListObjects
            Get
                Return _ListObjects
            End Get
        End Property

        Public ReadOnly Property AutoFilter As AutoFilter
            Get
                Return AutoFilterStore
            End Get
        End Property

        Public Property AutoFilterMode As Boolean
            Get
                Return AutoFilterStore IsNot Nothing
            End Get
            Set(value As Boolean)
                If Not value Then AutoFilterStore = Nothing
            End Set
        End Property

        Public ReadOnly Property FilterMode As Boolean
            Get
                Return AutoFilterStore IsNot Nothing AndAlso AutoFilterStore.FilterMode
            End Get
        End Property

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

        Public ReadOnly Property Type As XlSheetType
            Get
                Return XlSheetType.xlWorksheet
            End Get
        End Property

        ''' <summary>
        ''' Any value is stored as given here, while Excel raises an error when a change would leave
        ''' the workbook with no visible sheet.
        ''' </summary>
        Public Property Visible As XlSheetVisibility = XlSheetVisibility.xlSheetVisible

        Public Sub Activate()
            Parent.Activate()
            Parent.ActiveWindow.ActiveSheet = Me
        End Sub
    End Class

    ''' <summary>Stand-in for Excel's Worksheet.</summary>
    Public Class Worksheet
        Inherits _Worksheet
        Friend Sub New(book As Workbook, name As String)
            MyBase.New(book, name)
        End Sub
    End Class

    ''' <summary>
    ''' Stand-in for Excel's Borders: the edges of a range or a style's borders. One edge reads the
    ''' line shared with the neighbour; the collection reads the range's own border format.
    ''' </summary>
    Public Class Borders
        Private ReadOnly R As Range, L As Link
        Friend Sub New(r As Range)
            Me.R = r
        End Sub
        Friend Sub New(l As Link)
            Me.L = l
        End Sub

        ''' <summary>Edge keys: "H,r,c" is the line above cell (r,c); "V,r,c" the line left of it.</summary>
        Private Function Keys(index As XlBordersIndex) As List(Of String)
            Dim list As New List(Of String)
            For Each a In R.Areas
                ' A whole-column or whole-row area is cut off at the sheet's used extent as it
                ' stands at this call, so a border set on such a range does not reach cells used
                ' later, where Excel formats the entire column or row.
                Dim r2 = If(a(2) = A1.MaxRow, Math.Max(a(0), R.Sheet.MaxUsedRow), a(2)), c2 = If(a(3) = A1.MaxCol, Math.Max(a(1), R.Sheet.MaxUsedCol), a(3))
                For rr = a(0) To r2
                    For cc = a(1) To c2
                        Select Case index
                            Case XlBordersIndex.xlEdgeTop : If rr = a(0) Then list.Add("H," & rr & "," & cc)
                            Case XlBordersIndex.xlEdgeBottom : If rr = r2 Then list.Add("H," & (rr + 1) & "," & cc)
                            Case XlBordersIndex.xlEdgeLeft : If cc = a(1) Then list.Add("V," & rr & "," & cc)
                            Case XlBordersIndex.xlEdgeRight : If cc = c2 Then list.Add("V," & rr & "," & (cc + 1))
                            Case XlBordersIndex.xlInsideHorizontal : If rr > a(0) Then list.Add("H," & rr & "," & cc)
                            Case XlBordersIndex.xlInsideVertical : If cc > a(1) Then list.Add("V," & rr & "," & cc)
                            Case Else : list.Add("D" & CInt(index) & "," & rr & "," & cc)
                        End Select
                    Next
                Next
            Next
            Return list
        End Function

        Default Public ReadOnly Property Item(Index As XlBordersIndex) As Border
            Get
                Return Edge(Index, False)
            End Get
        End Property

        Private Function Edge(index As XlBordersIndex, own As Boolean) As Border
            If R Is Nothing Then Return New Border(L.Child("Borders" & CInt(index) & "."))
            Dim side As String = Nothing
            If index = XlBordersIndex.xlEdgeTop OrElse index = XlBordersIndex.xlEdgeLeft Then side = "B"
            If index = XlBordersIndex.xlEdgeBottom OrElse index = XlBordersIndex.xlEdgeRight Then side = "A"
            Return New Border(R.Sheet.EdgeLink(Keys(index), side, own))
        End Function

        Private Function AllEdges() As List(Of Border)
            Dim list As New List(Of Border)
            For Each i In New XlBordersIndex() {XlBordersIndex.xlEdgeLeft, XlBordersIndex.xlEdgeTop, XlBordersIndex.xlEdgeBottom, XlBordersIndex.xlEdgeRight, XlBordersIndex.xlInsideVertical, XlBordersIndex.xlInsideHorizontal}
                If R IsNot Nothing AndAlso i >= XlBordersIndex.xlInsideVertical AndAlso Keys(i).Count = 0 Then Continue For
                list.Add(Edge(i, True))
            Next
            Return list
        End Function

        Private Function Common(f As Func(Of Border, Object)) As Object
            Dim vals = AllEdges().Select(f).Distinct().ToList()
            Return If(vals.Count = 1, vals(0), DBNull.Value)
        End Function

        Public Property LineStyle As Object
            Get
                Return Common(Function(b) b.LineStyle)
            End Get
            Set(value As Object)
                For Each b In AllEdges()
                    b.LineStyle = value
                Next
            End Set
        End Property

        Public Property Weight As Object
            Get
                Return Common(Function(b) b.Weight)
            End Get
            Set(value As Object)
                For Each b In AllEdges()
                    b.Weight = value
                Next
            End Set
        End Property

        Public Property Color As Object
            Get
                Return Common(Function(b) b.Color)
            End Get
            Set(value As Object)
                For Each b In AllEdges()
                    b.Color = value
                Next
            End Set
        End Property
    End Class

End Namespace
