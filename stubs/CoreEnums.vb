' Stand-in for Office's shared object model (Microsoft.Office.Core): the enum values the program uses.
Namespace Microsoft.Office.Core

    Public Enum MsoArrowheadStyle
        msoArrowheadOpen = 3
    End Enum

    Public Enum MsoAutoShapeType
        msoShapeRectangle = 1
        msoShapeRoundedRectangle = 5
    End Enum

    Public Enum MsoDocInspectorStatus
        msoDocInspectorStatusDocOk = 0
    End Enum

    Public Enum MsoLineDashStyle
        msoLineDash = 4
    End Enum

    Public Enum MsoPictureColorType
        msoPictureGrayscale = 2
    End Enum

    Public Enum MsoPictureEffectType
        msoEffectBrightnessContrast = 3
        msoEffectSharpenSoften = 25
    End Enum

    Public Enum MsoShapeType
        msoSmartArt = 24
    End Enum

    ''' <summary>
    ''' Only msoTrue is named here; Office's MsoTriState also has msoFalse (0).
    ''' </summary>
    Public Enum MsoTriState
        msoTrue = -1
    End Enum

End Namespace
