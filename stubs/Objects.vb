' Stand-in for Excel's object model: no Excel runs here. Plain objects that hold what a learner
' set, with Excel's defaults for what was never set.
Namespace Microsoft.Office.Interop.Excel

    ''' <summary>Stand-in for Excel's Font.</summary>
    Public Class Font
        Friend L As Link
        Public Sub New()
            Me.New(New Bag().Link())
        End Sub
        Friend Sub New(l As Link)
            Me.L = l
        End Sub
        Public Property Bold As Object
            Get
                Return L.G("Bold", False)
            End Get
            Set(value As Object)
                L.S("Bold", value)
            End Set
        End Property
        Public Property Italic As Object
            Get
                Return L.G("Italic", False)
            End Get
            Set(value As Object)
                L.S("Italic", value)
            End Set
        End Property
        Public Property Color As Object
            Get
                Return L.G("Color", 0)
            End Get
            Set(value As Object)
                L.S("Color", value)
            End Set
        End Property
        Public Property Size As Object
            Get
                Return L.G("Size", 11)
            End Get
            Set(value As Object)
                L.S("Size", value)
            End Set
        End Property
        Public Property Name As Object
            Get
                Return L.G("Name", "ＭＳ Ｐゴシック")
            End Get
            Set(value As Object)
                L.S("Name", value)
            End Set
        End Property
        Public Property TintAndShade As Object
            Get
                Return L.G("TintAndShade", 0)
            End Get
            Set(value As Object)
                L.S("TintAndShade", value)
            End Set
        End Property
        Public Property Underline As Object
            Get
                Return L.G("Underline", -4142)
            End Get
            Set(value As Object)
                L.S("Underline", value)
            End Set
        End Property
    End Class

    ''' <summary>Stand-in for Excel's Interior.</summary>
    Public Class Interior
        Friend L As Link
        Public Sub New()
            Me.New(New Bag().Link())
        End Sub
        Friend Sub New(l As Link)
            Me.L = l
        End Sub
        Public Property Color As Object
            Get
                Return L.G("Color", 16777215)
            End Get
            Set(value As Object)
                L.S("Color", value)
            End Set
        End Property
        Public Property Pattern As Object
            Get
                Return L.G("Pattern", -4142)
            End Get
            Set(value As Object)
                L.S("Pattern", value)
            End Set
        End Property
        Public Property PatternColor As Object
            Get
                Return L.G("PatternColor", 0)
            End Get
            Set(value As Object)
                L.S("PatternColor", value)
            End Set
        End Property
        Public Property TintAndShade As Object
            Get
                Return L.G("TintAndShade", 0)
            End Get
            Set(value As Object)
                L.S("TintAndShade", value)
            End Set
        End Property
    End Class

    ''' <summary>Stand-in for Excel's Border.</summary>
    Public Class Border
        Friend L As Link
        Friend Sub New(l As Link)
            Me.L = l
        End Sub
        Public Property LineStyle As Object
            Get
                Return L.G("LineStyle", -4142)
            End Get
            Set(value As Object)
                L.S("LineStyle", value)
            End Set
        End Property
        Public Property Weight As Object
            Get
                Return L.G("Weight", 2)
            End Get
            Set(value As Object)
                L.S("Weight", value)
            End Set
        End Property
        Public Property Color As Object
            Get
                Return L.G("Color", 0)
            End Get
            Set(value As Object)
                L.S("Color", value)
            End Set
        End Property
    End Class

    ''' <summary>Stand-in for Excel's Validation.</summary>
    Public Class Validation
        Friend L As Link
        Friend Sub New(l As Link)
            Me.L = l
        End Sub
        ''' <summary>Adds the rule to every cell of the range.</summary>
        Public Sub Add(Type As Object, Optional AlertStyle As Object = Nothing, Optional [Operator] As Object = Nothing, Optional Formula1 As Object = Nothing, Optional Formula2 As Object = Nothing)
            ' AlertStyle is ignored in this stub, and a second Add simply overwrites the rule,
            ' whereas Excel stores AlertStyle and raises an error when the range already has
            ' validation.
            L.S("Type", Type)
            L.S("Operator", [Operator])
            L.S("Formula1", Formula1)
            L.S("Formula2", Formula2)
        End Sub
        ''' <summary>A cell with no rule, or cells whose rules differ, throw as Excel does.</summary>
        Private Function Read(name As String) As Object
            ' Excel raises a COMException here; this stub throws InvalidOperationException, so a
            ' catch written only for COMException will not see it.
            If L.G("Type", Nothing) Is Nothing OrElse L.G("Type", Nothing) Is DBNull.Value Then Throw New InvalidOperationException("no validation")
            Return L.G(name, Nothing)
        End Function
        Public ReadOnly Property Type As Object
            Get
                Return Read("Type")
            End Get
        End Property
        Public ReadOnly Property [Operator] As Object
            Get
                Return Read("Operator")
            End Get
        End Property
        Public ReadOnly Property Formula1 As Object
            Get
                Return Read("Formula1")
            End Get
        End Property
        Public ReadOnly Property Formula2 As Object
            Get
                Return Read("Formula2")
            End Get
        End Property
    End Class

    ''' <summary>Stand-in for Excel's FormatColor.</summary>
    Public Class FormatColor
        Public Property ColorIndex As Object = XlColorIndex.xlColorIndexNone
        Public Property Color As Object = 0
        Public Property TintAndShade As Object = 0
        Public Property ThemeColor As Object = 0
    End Class

    ''' <summary>Stand-in for Excel's ConditionValue.</summary>
    Public Class ConditionValue
        Public Property Type As XlConditionValueTypes
        Public Property Value As Object
    End Class

    ''' <summary>Stand-in for Excel's IconCriterion.</summary>
    Public Class IconCriterion
        Public Property Type As Object = 3
        Public Property Value As Object = 0
    End Class

    ''' <summary>Stand-in for Excel's IconSet.</summary>
    Public Class IconSet
        Public Property ID As XlIconSet
    End Class

    ''' <summary>Stand-in for Excel's Tab.</summary>
    Public Class Tab
        Public Property ColorIndex As Object = XlColorIndex.xlColorIndexNone
        Public Property ThemeColor As Object = 0
    End Class

    ''' <summary>Stand-in for Excel's HeaderFooter.</summary>
    Public Class HeaderFooter
        Public Property Text As String = ""
    End Class

    ''' <summary>Stand-in for Excel's Page.</summary>
    Public Class Page
        Public Property LeftHeader As New HeaderFooter
        Public Property CenterHeader As New HeaderFooter
        Public Property RightHeader As New HeaderFooter
        Public Property LeftFooter As New HeaderFooter
        Public Property CenterFooter As New HeaderFooter
        Public Property RightFooter As New HeaderFooter
    End Class

    ''' <summary>Stand-in for Excel's Graphic.</summary>
    Public Class Graphic
        Public Property Filename As String = ""
        Public Property ColorType As Microsoft.Office.Core.MsoPictureColorType = CType(1, Microsoft.Office.Core.MsoPictureColorType)
        Public Property Brightness As Single = 0.5
        Public Property Contrast As Single = 0.5
    End Class

    ''' <summary>Stand-in for Excel's PageSetup (margins in points).</summary>
    Public Class PageSetup
        Public Property PrintArea As String
        Public Property PrintTitleRows As String = ""
        Public Property PrintTitleColumns As String = ""
        Public Property LeftHeader As String = ""
        Public Property CenterHeader As String = ""
        Public Property RightHeader As String = ""
        Public Property LeftFooter As String = ""
        Public Property CenterFooter As String = ""
        Public Property RightFooter As String = ""
        Public Property FirstPage As New Page
        Public Property EvenPage As New Page
        Public Property TopMargin As Double = 54
        Public Property BottomMargin As Double = 54
        Public Property LeftMargin As Double = 50.4
        Public Property RightMargin As Double = 50.4
        Public Property HeaderMargin As Double = 21.6
        Public Property FooterMargin As Double = 21.6
        Public Property Zoom As Object = 100
        Public Property FitToPagesWide As Object = 1
        Public Property FitToPagesTall As Object = 1
        Public Property PaperSize As XlPaperSize = XlPaperSize.xlPaperA4
        Public Property Orientation As XlPageOrientation = XlPageOrientation.xlPortrait
        Public Property CenterHorizontally As Boolean
        Public Property CenterVertically As Boolean
        Public Property PrintGridlines As Boolean
        Public Property PrintHeadings As Boolean
        Public Property DifferentFirstPageHeaderFooter As Boolean
        Public Property OddAndEvenPagesHeaderFooter As Boolean
        Public Property CenterFooterPicture As New Graphic
        Public Property LeftFooterPicture As New Graphic
        Public Property RightFooterPicture As New Graphic
    End Class

    ''' <summary>Stand-in for Excel's AutoRecover.</summary>
    Public Class AutoRecover
        Public Property Time As Integer = 10
        Public Property Enabled As Boolean = True
    End Class

    ''' <summary>Stand-in for Excel's Hyperlink.</summary>
    Public Class Hyperlink
        Public Property Address As String = ""
        Public Property SubAddress As String = ""
        Public Property ScreenTip As String
    End Class

    ''' <summary>Stand-in for Excel's Name: Value is the RefersTo text.</summary>
    Public Class Name
        Public Property Name As String
        Public Property NameLocal As String
        Public Property Value As String
        Public Property MacroType As XlXLMMacroType = CType(3, XlXLMMacroType)
    End Class

    ''' <summary>Stand-in for Excel's Shape.</summary>
    Public Class Shape
        Public Property Type As Microsoft.Office.Core.MsoShapeType = CType(1, Microsoft.Office.Core.MsoShapeType)
        Public Property Name As String = ""
        Public Property AutoShapeType As Microsoft.Office.Core.MsoAutoShapeType = Microsoft.Office.Core.MsoAutoShapeType.msoShapeRectangle
        Public Property Width As Single
        Public Property Height As Single
        Public Property Top As Single
        Public Property Left As Single
        Public Property Rotation As Single
        Public Property OLEFormat As New OLEFormat
        Public Property Chart As Chart
        Public Property SmartArt As Microsoft.Office.Core.SmartArt
        Public Property TextFrame2 As New TextFrame2
        Public Property Fill As New FillFormat
        Public Property Line As New LineFormat
    End Class

    ''' <summary>Stand-in for Excel's ShapeRange: one shape.</summary>
    Public Class ShapeRange
        ''' <summary>
        ''' Only AutoShapeType and Fill are exposed, read from the wrapped shape; Excel's ShapeRange
        ''' has many more members.
        ''' </summary>
        Private ReadOnly S As Shape
        Friend Sub New(s As Shape)
            Me.S = s
        End Sub
        Public ReadOnly Property AutoShapeType As Microsoft.Office.Core.MsoAutoShapeType
            Get
                Return S.AutoShapeType
            End Get
        End Property
        Public ReadOnly Property Fill As FillFormat
            Get
                Return S.Fill
            End Get
        End Property
    End Class

    ''' <summary>Stand-in for Excel's OLEFormat.</summary>
    Public Class OLEFormat
        Public Property [Object] As Object
    End Class

    ''' <summary>Stand-in for Excel's ChartObject.</summary>
    Public Class ChartObject
        Public Property Chart As Chart
        Public Property Height As Double
        Public Property Width As Double
        Public Property ShapeRange As ShapeRange
    End Class

    ''' <summary>Stand-in for Excel's FillFormat.</summary>
    Public Class FillFormat
        Public Property GradientVariant As Integer
        Public Property PictureEffects As New Microsoft.Office.Core.PictureEffects
        Public Property BackColor As New ColorFormat
    End Class

    ''' <summary>Stand-in for Excel's ColorFormat.</summary>
    Public Class ColorFormat
        Public Property RGB As Integer = 16777215
    End Class

    ''' <summary>Stand-in for Excel's LineFormat.</summary>
    Public Class LineFormat
        Public Property BeginArrowheadStyle As Microsoft.Office.Core.MsoArrowheadStyle = CType(1, Microsoft.Office.Core.MsoArrowheadStyle)
        Public Property EndArrowheadStyle As Microsoft.Office.Core.MsoArrowheadStyle = CType(1, Microsoft.Office.Core.MsoArrowheadStyle)
        Public Property DashStyle As Microsoft.Office.Core.MsoLineDashStyle = CType(1, Microsoft.Office.Core.MsoLineDashStyle)
        Public Property Weight As Single = 0.75
    End Class

    ''' <summary>Stand-in for Excel's TextFrame2.</summary>
    Public Class TextFrame2
        Public Property TextRange As New Microsoft.Office.Core.TextRange2
    End Class

    ''' <summary>Stand-in for Excel's Series.</summary>
    Public Class Series
        Public Property Formula As String = ""
        Private ReadOnly _DataLabels As New DataLabels
        Public Function DataLabels() As Object
            ' Takes no Index argument and always returns the whole collection; Excel's
            ' Series.DataLabels(Index) returns a single label when given one.
            Return _DataLabels
        End Function
    End Class

    ''' <summary>Stand-in for Excel's DataLabels.</summary>
    Public Class DataLabels
        Public Property ShowCategoryName As Boolean
        Public Property ShowValue As Boolean
        Public Property ShowPercentage As Boolean
        ''' <summary>
        ''' Unlike Excel, where NumberFormat gives English codes such as General and
        ''' NumberFormatLocal gives the local form, both default here to the local form, and setting
        ''' one leaves the other unchanged.
        ''' </summary>
        Public Property NumberFormat As String = "G/標準"
        Public Property NumberFormatLocal As Object = "G/標準"
    End Class

    ''' <summary>Stand-in for Excel's Legend.</summary>
    Public Class Legend
        Public Property IncludeInLayout As Boolean = True
        Public Property Position As XlLegendPosition = XlLegendPosition.xlLegendPositionRight
    End Class

    ''' <summary>Stand-in for Excel's PlotArea.</summary>
    Public Class PlotArea
        Public Property Position As XlChartElementPosition = XlChartElementPosition.xlChartElementPositionAutomatic
    End Class

    ''' <summary>Stand-in for Excel's FormatCondition.</summary>
    Public Class FormatCondition
        Public Property Type As Integer
        Public Property Formula1 As String
        Public Property [Operator] As Integer
        Public Property StopIfTrue As Boolean
        Public Property Font As New Font
        Public Property Interior As New Interior
        Public Property AppliesTo As Range
        Public Property Text As String
    End Class

    ''' <summary>Stand-in for Excel's Databar.</summary>
    Public Class Databar
        Public Property ShowValue As Boolean = True
        Public Property BarFillType As XlDataBarFillType = XlDataBarFillType.xlDataBarFillGradient
        Public Property BarColor As New FormatColor
        Public Property MinPoint As New ConditionValue
        Public Property MaxPoint As New ConditionValue
        Public Property AppliesTo As Range
    End Class

    ''' <summary>Stand-in for Excel's IconSetCondition.</summary>
    Public Class IconSetCondition
        Public Property Type As Integer = 6
        Public Property ReverseOrder As Boolean
        Public Property ShowIconOnly As Boolean
        Public Property IconCriteria As New IconCriteria
        Public Property IconSet As New IconSet
        Public Property AppliesTo As Range
    End Class

    ''' <summary>Stand-in for Excel's AboveAverage.</summary>
    Public Class AboveAverage
        Public Property Type As Integer = 12
        Public Property AboveBelow As XlAboveBelow
        Public Property Interior As New Interior
        Public Property Font As New Font
        Public Property StopIfTrue As Boolean
        Public Property AppliesTo As Range
    End Class

    ''' <summary>Stand-in for Excel's SparklineGroup: Location is the range it is drawn in.</summary>
    Public Class SparklineGroup
        Public Property SourceData As String
        Public Property Type As XlSparkType = XlSparkType.xlSparkLine
        Public Property LineWeight As Object = 0.75
        Public Property SeriesColor As New FormatColor
        Public Property Points As New SparkPoints
        Public Property Axes As New SparkAxes
        Public Property Location As Range
    End Class

    ''' <summary>Stand-in for Excel's SparkPoints.</summary>
    Public Class SparkPoints
        Public Property Markers As New SparkColor
        Public Property Negative As New SparkColor
    End Class

    ''' <summary>Stand-in for Excel's SparkColor.</summary>
    Public Class SparkColor
        Public Property Visible As Boolean
        Public Property Color As New FormatColor
    End Class

    ''' <summary>Stand-in for Excel's SparkAxes.</summary>
    Public Class SparkAxes
        Public Property Vertical As New SparkVerticalAxis
        Public Property Horizontal As New SparkHorizontalAxis
    End Class

    ''' <summary>Stand-in for Excel's SparkVerticalAxis.</summary>
    Public Class SparkVerticalAxis
        Public Property MinScaleType As XlSparkScale = CType(2, XlSparkScale)
        Public Property CustomMinScaleValue As Object
    End Class

    ''' <summary>Stand-in for Excel's SparkHorizontalAxis.</summary>
    Public Class SparkHorizontalAxis
        Public Property IsDateAxis As Boolean
        Public Property Axis As New SparkColor
        Public Property RightToLeftPlotOrder As Boolean
    End Class

    ''' <summary>Stand-in for Excel's Filter.</summary>
    Public Class Filter
        Public Property [On] As Boolean
        Public Property Count As Integer
        Public Property Criteria1 As Object
        Public Property Criteria2 As Object
        Public Property [Operator] As XlAutoFilterOperator
    End Class

    ''' <summary>Stand-in for Excel's Pane.</summary>
    Public Class Pane
        Public Property ScrollRow As Integer = 1
        Public Property ScrollColumn As Integer = 1
        Public Property VisibleRange As Range
    End Class

    ''' <summary>Stand-in for Excel's HPageBreak: Location is the first cell below the break.</summary>
    Public Class HPageBreak
        Private ReadOnly _Location As Range
        Friend Sub New(location As Range)
            _Location = location
        End Sub
        Public Function Location() As Range
            ' Read-only in this stub; Excel's HPageBreak.Location can also be set to move the
            ' break.
            Return _Location
        End Function
    End Class

    ''' <summary>Stand-in for Excel's VPageBreak: Location is the first cell right of the break.</summary>
    Public Class VPageBreak
        Public Property Location As Range
    End Class

    ''' <summary>Stand-in for Excel's Comments.</summary>
    Public Class Comments
        Friend Sub New(count As Integer)
            Me.Count = count
        End Sub
        Public ReadOnly Property Count As Integer
    End Class

    ''' <summary>Stand-in for Excel's Comment.</summary>
    Public Class Comment
        ''' <summary>
        ''' Excel fills Author with the user's name when a comment is added; here it stays empty
        ''' until set.
        ''' </summary>
        Public Property Author As String = ""
        Public Property Visible As Boolean
        Public Property Shape As New Shape
        Private _Text As String = ""
        ''' <summary>Returns the text; with an argument, sets it first.</summary>
        Public Function Text(Optional NewText As Object = Nothing, Optional Start As Object = Nothing, Optional Overwrite As Object = Nothing) As String
            ' Start and Overwrite are ignored, so any NewText replaces the whole text; Excel
            ' instead places NewText at Start and inserts it unless Overwrite is True.
            If NewText IsNot Nothing Then _Text = CStr(NewText)
            Return _Text
        End Function
    End Class

End Namespace
