' Stand-in for Excel's object model: the enum values the program uses, with Excel 2010's numbers.
Namespace Microsoft.Office.Interop.Excel

    Public Enum Constants
        xlCenter = -4108
        xlCombination = -4111
        xlContext = -5002
        xlLeft = -4131
        xlNone = -4142
        xlSolid = 1
    End Enum

    Public Enum XlAutoFilterOperator
        xlFilterDynamic = 11
    End Enum

    Public Enum XlBorderWeight
        xlThin = 2
        xlMedium = -4138
        xlThick = 4
    End Enum

    Public Enum XlBordersIndex
        xlEdgeLeft = 7
        xlEdgeTop = 8
        xlEdgeBottom = 9
        xlEdgeRight = 10
        xlInsideVertical = 11
        xlInsideHorizontal = 12
    End Enum

    Public Enum XlChartType
        xlXYScatter = -4169
        xlRadarMarkers = 81
        xlCylinderBarClustered = 95
    End Enum

    Public Enum XlChartElementPosition
        xlChartElementPositionAutomatic = -4105
    End Enum

    Public Enum XlColorIndex
        xlColorIndexNone = -4142
    End Enum

    Public Enum XlCommentDisplayMode
        xlCommentIndicatorOnly = -1
        xlCommentAndIndicator = 1
    End Enum

    Public Enum XlConditionValueTypes
        xlConditionValueNumber = 0
        xlConditionValuePercent = 3
    End Enum

    Public Enum XlDataBarFillType
        xlDataBarFillGradient = 1
    End Enum

    Public Enum XlFormatConditionOperator
        xlEqual = 3
        xlGreater = 5
        xlLess = 6
        xlGreaterEqual = 7
        xlLessEqual = 8
    End Enum

    Public Enum XlFormatConditionType
        xlCellValue = 1
        xlExpression = 2
        xlIconSets = 6
        xlTextString = 9
        xlAboveAverageCondition = 12
    End Enum

    Public Enum XlHAlign
        xlHAlignGeneral = 1
        xlHAlignCenterAcrossSelection = 7
        xlHAlignCenter = -4108
    End Enum

    Public Enum XlIconSet
        xl4CRV = 12
        xl5Arrows = 14
    End Enum

    Public Enum XlLegendPosition
        xlLegendPositionTop = -4160
        xlLegendPositionRight = -4152
    End Enum

    Public Enum XlLineStyle
        xlContinuous = 1
        xlDot = -4118
        xlDouble = -4119
        xlLineStyleNone = -4142
    End Enum

    Public Enum XlPageOrientation
        xlPortrait = 1
        xlLandscape = 2
    End Enum

    Public Enum XlPaperSize
        xlPaperA4 = 9
        xlPaperB5 = 13
    End Enum

    Public Enum XlReferenceStyle
        xlA1 = 1
    End Enum

    Public Enum XlRgbColor
        rgbWhite = 16777215
    End Enum

    Public Enum XlSheetType
        xlWorksheet = -4167
    End Enum

    ''' <summary>
    ''' Excel also names xlSparkScaleSingle (2); it has no member here, though SparkVerticalAxis
    ''' defaults to that value.
    ''' </summary>
    Public Enum XlSparkScale
        xlSparkScaleGroup = 1
        xlSparkScaleCustom = 3
    End Enum

    Public Enum XlSparkType
        xlSparkLine = 1
        xlSparkColumn = 2
        xlSparkColumnStacked100 = 3
    End Enum

    Public Enum XlThemeColor
        xlThemeColorAccent1 = 5
        xlThemeColorAccent2 = 6
        xlThemeColorAccent3 = 7
        xlThemeColorAccent4 = 8
        xlThemeColorAccent5 = 9
    End Enum

    Public Enum XlVAlign
        xlVAlignTop = -4160
        xlVAlignCenter = -4108
    End Enum

    Public Enum XlWindowView
        xlNormalView = 1
        xlPageBreakPreview = 2
        xlPageLayoutView = 3
    End Enum

    ''' <summary>
    ''' xlNotXLM (3), Excel's value for a plain name, has no member here, though Name.MacroType
    ''' defaults to it.
    ''' </summary>
    Public Enum XlXLMMacroType
        xlFunction = 1
    End Enum

    Public Enum XlSheetVisibility
        xlSheetVisible = -1
        xlSheetHidden = 0
        xlSheetVeryHidden = 2
    End Enum

    Public Enum XlAboveBelow
        xlAboveAverage = 0
    End Enum

End Namespace
