' Stand-in for Excel's object model: no Excel runs here. A Range is a set of areas on one sheet;
' what a learner set on its cells is kept per cell and read back as Excel reports it.
Namespace Microsoft.Office.Interop.Excel

    ''' <summary>Stand-in for Excel's Range.</summary>
    Public Class Range
        Implements IEnumerable
        Friend ReadOnly Sheet As _Worksheet
        Friend ReadOnly Areas As List(Of Integer())
        ''' <summary>0: cells, 1: columns (Range.Columns), 2: rows (Range.Rows).</summary>
        Friend ReadOnly Kind As Integer
        Friend L As Link

        Friend Sub New(sheet As _Worksheet, areas As List(Of Integer()), Optional kind As Integer = 0)
            Me.Sheet = sheet
            Me.Areas = areas
            Me.Kind = kind
            L = New Link(AddressOf GetP, AddressOf SetP, "")
        End Sub

        Private Function First() As Integer()
            Return Areas(0)
        End Function

        ''' <summary>Every cell of every area, clipped to the part of the sheet in use.</summary>
        Friend Iterator Function CellList() As IEnumerable(Of Integer())
            For Each a In Areas
                ' For a whole-column or whole-row area this stops at the last used row or column,
                ' so For Each yields fewer cells than Excel and than Count.
                Dim r2 = If(a(2) = A1.MaxRow, Math.Max(a(0), Sheet.MaxUsedRow), a(2)), c2 = If(a(3) = A1.MaxCol, Math.Max(a(1), Sheet.MaxUsedCol), a(3))
                For r = a(0) To r2
                    For c = a(1) To c2
                        Yield New Integer() {r, c}
                    Next
                Next
            Next
        End Function

        ''' <summary>The common value of all cells, else Null (DBNull), as Excel reports a mixed range.</summary>
        Friend Function Agg(f As Func(Of Integer, Integer, Object)) As Object
            Dim first As Boolean = True, result As Object = Nothing
            For Each rc In CellList()
                Dim v = f(rc(0), rc(1))
                If first Then
                    result = v
                    first = False
                ElseIf Not Object.Equals(result, v) Then
                    Return DBNull.Value
                End If
            Next
            Return result
        End Function

        Friend Function GetP(key As String, def As Object) As Object
            Return Agg(Function(r, c) Sheet.CellBag(r, c, False).GetP(key, def))
        End Function

        Friend Sub SetP(key As String, v As Object)
            For Each rc In CellList()
                Sheet.CellBag(rc(0), rc(1), True).SetP(key, v)
            Next
        End Sub

        Private Function Cell(r As Integer, c As Integer) As Range
            Return New Range(Sheet, New List(Of Integer()) From {New Integer() {r, c, r, c}})
        End Function

#Region "Cells, rows and columns"

        Default Public ReadOnly Property Item(RowIndex As Object, Optional ColumnIndex As Object = Nothing) As Object
            Get
                Dim a = First()
                If Kind = 1 Then
                    If TypeOf RowIndex Is String Then
                        Dim p = A1.Parse(CStr(RowIndex))(0)
                        Return New Range(Sheet, New List(Of Integer()) From {New Integer() {a(0), a(1) + p(1) - 1, a(2), a(1) + p(3) - 1}}, 1)
                    End If
                    Dim c = a(1) + CInt(RowIndex) - 1
                    Return New Range(Sheet, New List(Of Integer()) From {New Integer() {a(0), c, a(2), c}}, 1)
                ElseIf Kind = 2 Then
                    If TypeOf RowIndex Is String Then
                        Dim p = A1.Parse(CStr(RowIndex))(0)
                        Return New Range(Sheet, New List(Of Integer()) From {New Integer() {a(0) + p(0) - 1, a(1), a(0) + p(2) - 1, a(3)}}, 2)
                    End If
                    Dim r = a(0) + CInt(RowIndex) - 1
                    Return New Range(Sheet, New List(Of Integer()) From {New Integer() {r, a(1), r, a(3)}}, 2)
                End If
                If ColumnIndex Is Nothing Then
                    Dim n = CInt(RowIndex) - 1, w = a(3) - a(1) + 1
                    Return Cell(a(0) + n \ w, a(1) + n Mod w)
                End If
                ' A column letter as ColumnIndex, as in Excel's Cells(1, "B"), fails here at CInt;
                ' Excel accepts it.
                Return Cell(a(0) + CInt(RowIndex) - 1, a(1) + CInt(ColumnIndex) - 1)
            End Get
        End Property

        Public ReadOnly Property Columns As Range
            Get
                Return New Range(Sheet, Areas, 1)
            End Get
        End Property

        Public ReadOnly Property Rows As Range
            Get
                Return New Range(Sheet, Areas, 2)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                If Kind = 1 Then Return First()(3) - First()(1) + 1
                If Kind = 2 Then Return First()(2) - First()(0) + 1
                Return Areas.Sum(Function(a) CLng(a(2) - a(0) + 1) * (a(3) - a(1) + 1))
            End Get
        End Property

        Public ReadOnly Property Column As Integer
            Get
                Return First()(1)
            End Get
        End Property

        Public ReadOnly Property Row As Integer
            Get
                Return First()(0)
            End Get
        End Property

        Public Function Address(Optional RowAbsolute As Object = True, Optional ColumnAbsolute As Object = True, Optional ReferenceStyle As XlReferenceStyle = XlReferenceStyle.xlA1, Optional External As Object = Nothing, Optional RelativeTo As Object = Nothing) As String
            ' ReferenceStyle, External and RelativeTo are ignored, so no workbook or sheet prefix
            ' is ever added, unlike Excel with External True.
            Return String.Join(",", Areas.Select(Function(a) A1.Format(a, CBool(RowAbsolute), CBool(ColumnAbsolute))))
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return CellList().Select(Function(rc) Cell(rc(0), rc(1))).GetEnumerator()
        End Function

#End Region

#Region "Content"

        Public Property Value(Optional RangeValueDataType As Object = Nothing) As Object
            Get
                ' On a range of several cells this returns the cells' common value or DBNull;
                ' Excel returns a two-dimensional array of every cell instead.
                Return GetP("Value", Nothing)
            End Get
            Set(v As Object)
                SetP("Value", v)
                SetP("Formula", Nothing)
                SetP("Text", Nothing)
            End Set
        End Property

        Public ReadOnly Property Value2 As Object
            Get
                Dim v = Value
                If TypeOf v Is Date Then Return CDate(v).ToOADate()
                Return v
            End Get
        End Property

        ''' <summary>Per cell: what was stored under key, else the value as text ("" when empty).</summary>
        Private Function StoredOrValue(key As String) As Object
            Return Agg(Function(r, c)
                           Dim b = Sheet.CellBag(r, c, False)
                           Dim stored = b.GetP(key, Nothing)
                           If stored IsNot Nothing Then Return stored
                           Dim v = b.GetP("Value", Nothing)
                           Return If(v Is Nothing, "", CStr(v))
                       End Function)
        End Function

        Public Property Formula As Object
            Get
                Return StoredOrValue("Formula")
            End Get
            Set(v As Object)
                If CStr(v).StartsWith("=") Then
                    ' A formula is stored but never calculated, so Value keeps its previous
                    ' content; in Excel, Value would then hold the formula's result.
                    SetP("Formula", v)
                Else
                    Value = v
                End If
            End Set
        End Property

        ''' <summary>What Excel displays: the text set with the value, else the value as text.</summary>
        Public Property Text As Object
            Get
                Return StoredOrValue("Text")
            End Get
            Set(v As Object)
                SetP("Text", v)
            End Set
        End Property

        Public Property NumberFormat As Object
            Get
                ' Excel returns English codes such as General from NumberFormat; this stub returns
                ' the local G/標準 for both NumberFormat and NumberFormatLocal, which share one
                ' stored key.
                Return GetP("NumberFormat", "G/標準")
            End Get
            Set(v As Object)
                SetP("NumberFormat", v)
            End Set
        End Property

        Public Property NumberFormatLocal As Object
            Get
                Return GetP("NumberFormat", "G/標準")
            End Get
            Set(v As Object)
                SetP("NumberFormat", v)
            End Set
        End Property

        Public Property Style As Object
            Get
                Dim n = GetP("Style", "標準")
                If n Is DBNull.Value Then Return n
                Return Sheet.Parent.Styles(CStr(n))
            End Get
            Set(v As Object)
                SetP("Style", If(TypeOf v Is Style, CType(v, Style).Name, CStr(v)))
            End Set
        End Property

#End Region

#Region "Format"

        Public ReadOnly Property Font As Font
            Get
                Return New Font(L.Child("Font."))
            End Get
        End Property

        Public ReadOnly Property Interior As Interior
            Get
                Return New Interior(L.Child("Interior."))
            End Get
        End Property

        Public ReadOnly Property Borders As Borders
            Get
                Return New Borders(Me)
            End Get
        End Property

        Public Property HorizontalAlignment As Object
            Get
                Return GetP("HorizontalAlignment", XlHAlign.xlHAlignGeneral)
            End Get
            Set(v As Object)
                SetP("HorizontalAlignment", v)
            End Set
        End Property

        Public Property VerticalAlignment As Object
            Get
                Return GetP("VerticalAlignment", XlVAlign.xlVAlignCenter)
            End Get
            Set(v As Object)
                SetP("VerticalAlignment", v)
            End Set
        End Property

        Public Property WrapText As Object
            Get
                Return GetP("WrapText", False)
            End Get
            Set(v As Object)
                SetP("WrapText", v)
            End Set
        End Property

        Public Property ShrinkToFit As Object
            Get
                Return GetP("ShrinkToFit", False)
            End Get
            Set(v As Object)
                SetP("ShrinkToFit", v)
            End Set
        End Property

        Public Property AddIndent As Object
            Get
                Return GetP("AddIndent", False)
            End Get
            Set(v As Object)
                SetP("AddIndent", v)
            End Set
        End Property

        Public Property IndentLevel As Object
            Get
                Return GetP("IndentLevel", 0)
            End Get
            Set(v As Object)
                SetP("IndentLevel", v)
            End Set
        End Property

        Public Property ReadingOrder As Integer
            Get
                Return GetP("ReadingOrder", Constants.xlContext)
            End Get
            Set(v As Integer)
                SetP("ReadingOrder", v)
            End Set
        End Property

        Public Property Locked As Object
            Get
                Return GetP("Locked", True)
            End Get
            Set(v As Object)
                SetP("Locked", v)
            End Set
        End Property

        ''' <summary>Merges the first area into one cell.</summary>
        Public Sub Merge()
            Dim a = First()
            ' Every cell of every area is marked with the first area's address, and the other
            ' cells keep their values, whereas Excel keeps only the upper-left cell's value.
            SetP("MergeArea", A1.Format(a))
        End Sub

        Public ReadOnly Property MergeCells As Object
            Get
                Return Agg(Function(r, c) Sheet.CellBag(r, c, False).GetP("MergeArea", Nothing) IsNot Nothing)
            End Get
        End Property

        Public ReadOnly Property MergeArea As Range
            Get
                Dim a = First()
                Dim m = Sheet.CellBag(a(0), a(1), False).GetP("MergeArea", Nothing)
                If m Is Nothing Then Return Cell(a(0), a(1))
                Return Sheet.Range(CStr(m))
            End Get
        End Property

#End Region

#Region "Size and position"

        Private Function Entire(which As Integer) As Boolean
            Return Kind = which OrElse Areas.All(Function(a) If(which = 1, a(0) = 1 AndAlso a(2) = A1.MaxRow, a(1) = 1 AndAlso a(3) = A1.MaxCol))
        End Function

        Public Property Hidden As Object
            Get
                If Entire(1) Then Return AggLines(Sheet.ColBags, 1, 3, "Hidden", False)
                Return AggLines(Sheet.RowBags, 0, 2, "Hidden", False)
            End Get
            Set(v As Object)
                If Entire(1) Then
                    SetLines(Sheet.ColBags, 1, 3, "Hidden", v)
                Else
                    ' A range that is neither whole columns nor whole rows hides its rows here;
                    ' Excel raises an error for such a range.
                    SetLines(Sheet.RowBags, 0, 2, "Hidden", v)
                End If
            End Set
        End Property

        Private Function AggLines(bags As Dictionary(Of Integer, Bag), i1 As Integer, i2 As Integer, key As String, def As Object) As Object
            Dim result As Object = Nothing, first As Boolean = True
            For Each a In Areas
                For i = a(i1) To Math.Min(a(i2), a(i1) + 1000)
                    Dim v = LineBag(bags, i).GetP(key, def)
                    If first Then
                        result = v
                        first = False
                    ElseIf Not Object.Equals(result, v) Then
                        Return DBNull.Value
                    End If
                Next
            Next
            Return result
        End Function

        Private Sub SetLines(bags As Dictionary(Of Integer, Bag), i1 As Integer, i2 As Integer, key As String, v As Object)
            For Each a In Areas
                For i = a(i1) To a(i2)
                    If Not bags.ContainsKey(i) Then bags(i) = New Bag
                    bags(i).SetP(key, v)
                Next
            Next
        End Sub

        Private Shared Function LineBag(bags As Dictionary(Of Integer, Bag), i As Integer) As Bag
            Dim b As Bag = Nothing
            If bags.TryGetValue(i, b) Then Return b
            Return New Bag
        End Function

        Private Function SumLines(bags As Dictionary(Of Integer, Bag), i1 As Integer, i2 As Integer, def As Double) As Double
            Dim s As Double = 0
            For i = i1 To i2
                s += CDbl(LineBag(bags, i).GetP("Size", def))
            Next
            Return s
        End Function

        ''' <summary>Width in points: the sum of the first area's column widths.</summary>
        Public Property Width As Object
            Get
                Return SumLines(Sheet.ColBags, First()(1), First()(3), 54.0)
            End Get
            Set(v As Object)
                ' Excel's Width is read-only; here each column gets the full value, so setting 60
                ' on A:B makes Width read 120.
                SetLines(Sheet.ColBags, 1, 3, "Size", CDbl(v))
            End Set
        End Property

        ''' <summary>Height in points: the sum of the first area's row heights.</summary>
        Public Property Height As Object
            Get
                Return SumLines(Sheet.RowBags, First()(0), First()(2), 13.5)
            End Get
            Set(v As Object)
                ' Excel's Height is also read-only; each row gets the full value, as with Width.
                SetLines(Sheet.RowBags, 0, 2, "Size", CDbl(v))
            End Set
        End Property

        Public ReadOnly Property Top As Object
            Get
                ' Hidden rows count at their stored or default height; Excel counts a hidden row
                ' as zero.
                Return SumLines(Sheet.RowBags, 1, First()(0) - 1, 13.5)
            End Get
        End Property

        Public ReadOnly Property Left As Object
            Get
                Return SumLines(Sheet.ColBags, 1, First()(1) - 1, 54.0)
            End Get
        End Property

#End Region

#Region "Comments, links, rules"

        Public ReadOnly Property Comment As Comment
            Get
                Return CType(Sheet.CellBag(First()(0), First()(1), False).GetP("Comment", Nothing), Comment)
            End Get
        End Property

        Public Function AddComment(Optional Text As Object = Nothing) As Comment
            ' Excel raises an error when the cell already has a comment; here the new comment
            ' replaces it.
            Dim c As New Comment
            c.Text(Text)
            Sheet.CellBag(First()(0), First()(1), True).SetP("Comment", c)
            Return c
        End Function

        Public ReadOnly Property Hyperlinks As Hyperlinks
            Get
                Return New Hyperlinks(Me)
            End Get
        End Property

        Public ReadOnly Property FormatConditions As FormatConditions
            Get
                Return New FormatConditions(Me)
            End Get
        End Property

        Public ReadOnly Property SparklineGroups As SparklineGroups
            Get
                Return New SparklineGroups(Me)
            End Get
        End Property

        Public ReadOnly Property Validation As Validation
            Get
                Return New Validation(L.Child("Validation."))
            End Get
        End Property

        Friend Function Touches(other As Range) As Boolean
            Return Sheet Is other.Sheet AndAlso Areas.Any(Function(a) other.Areas.Any(Function(b) A1.Intersects(a, b)))
        End Function

        ''' <summary>Sets an AutoFilter on this range (or on the table that holds it).</summary>
        Public Function AutoFilter(Optional Field As Object = Nothing, Optional Criteria1 As Object = Nothing, Optional [Operator] As XlAutoFilterOperator = CType(1, XlAutoFilterOperator), Optional Criteria2 As Object = Nothing) As Object
            ' Called with no arguments, Excel turns an existing filter off; here the filter is
            ' kept or created and nothing is removed.
            Dim owner = Sheet.ListObjects.Items.FirstOrDefault(Function(lo) lo.Range.Touches(Me))
            Dim af As AutoFilter
            If owner IsNot Nothing Then
                af = owner.AutoFilter
            Else
                If Sheet.AutoFilterStore Is Nothing Then Sheet.AutoFilterStore = New AutoFilter(Me)
                af = Sheet.AutoFilterStore
            End If
            If Field IsNot Nothing Then
                Dim f = af.Filters(CInt(Field))
                f.On = True
                f.Criteria1 = Criteria1
                f.Criteria2 = Criteria2
                f.Count = If(Criteria2 IsNot Nothing, 2, If(TypeOf Criteria1 Is Array, CType(Criteria1, Array).Length, 1))
                f.Operator = If(Criteria2 Is Nothing AndAlso [Operator] = CType(1, XlAutoFilterOperator), CType(0, XlAutoFilterOperator), [Operator])
            End If
            Return True
        End Function

        ''' <summary>Selects the range on the active window and activates its sheet.</summary>
        Public Function [Select]() As Object
            Sheet.Activate()
            Sheet.Parent.ActiveWindow.SheetBag(Sheet).SetP("Selection", Me)
            Return True
        End Function

#End Region

    End Class

End Namespace
