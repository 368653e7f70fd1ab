' Holds the fixed settings for the Excel practice product: display names, folder and icon names,
' exam categories, Excel process and window identifiers, registry keys and XML namespace prefixes.
' GetOfficeType and OfficeAppClassName both point at clsExcelWindow as the class that drives
' Excel. Option Strict Off permits late-bound calls in this file.
Option Strict Off
Imports Allevo.Office
Public Class clsMos
    Inherits clsMosBase

#Region "定数"

    Public Shared ReadOnly VersionCode As String = "02-001"
    Public Shared ReadOnly AppConstName As String = "MOS Excel 2010"
    Public Shared ReadOnly TextName As String = "Excel 2010"
    Public Shared ReadOnly LevelName As String = "スペシャリスト（一般）"
    Public Shared ReadOnly CdRomVolumeLabel As String = "EX2010S"
    Public Shared ReadOnly HistoryFolderName As String = "VELROVIK Shuppan History\MOS-Excel2010"
    Friend Shared ReadOnly _StudyFolderName As String = "MOS-Excel2010(2)"
    Friend Shared ReadOnly _IconName As String = "MOS2010.icon.ico"
    Public Shared ReadOnly OfficeAppClassName As String = "clsExcelWindow"
    ''' <summary>
    ''' Category names are index-aligned with ExamRandomQuestQtyList, so both arrays must keep eight
    ''' entries in the same order.
    ''' </summary>
    Public Shared ReadOnly StandardList As String() = New String() {"Excel環境の管理", "セルデータの作成", "セルやワークシートの書式設定", _
                                                                     "ワークシートやブックの管理", "数式や関数の適用", _
                                                                     "視覚的なデータの表示", "ワークシートのデータの共有", "データの分析と整理"}
    ''' <summary>
    ''' The number of random questions per category, matching StandardList by index; the counts add
    ''' up to 25 questions per exam.
    ''' </summary>
    Public Shared ReadOnly ExamRandomQuestQtyList As Integer() = New Integer() {2, 2, 4, 3, 5, 4, 2, 3}

    Public Shared ReadOnly OfficeFileName As String = "EXCEL.EXE"
    ''' <summary>
    ''' clsExcelWindow uses this class name and InnerWindowTitle to find Excel's main window after
    ''' starting it.
    ''' </summary>
    Public Shared ReadOnly WindowClassName As String = "XLMAIN"
    Public Shared ReadOnly InnerWindowTitle As String = "Microsoft Excel"
    Public Shared ReadOnly OfficeInstallRootKey As String = "Software\Microsoft\Office\14.0\Excel\InstallRoot"
    Public Shared ReadOnly OfficeOptionsKey As String = "Software\Microsoft\Office\14.0\Excel\Options"

    ''' <summary>
    ''' Each entry is a two-element array holding a prefix and its namespace URI, covering Office
    ''' packages, relationships, VML and DrawingML chart, diagram, picture and spreadsheet drawing
    ''' parts.
    ''' </summary>
    Public Shared ReadOnly XmlNamespaceList As String()() = { _
                                       New String() {"pkg", _
                                              "http://schemas.microsoft.com/office/2006/xmlPackage"}, _
            New String() {"mc", "http://schemas.openxmlformats.org/markup-compatibility/2006"}, _
            New String() {"r", _
                          "http://schemas.openxmlformats.org/officeDocument/2006/relationships"}, _
            New String() {"o", "urn:schemas-microsoft-com:office:office"}, _
            New String() {"v", "urn:schemas-microsoft-com:vml"}, _
            New String() {"a", _
                          "http://schemas.openxmlformats.org/drawingml/2006/main"}, _
            New String() {"c", _
                          "http://schemas.openxmlformats.org/drawingml/2006/chart"}, _
            New String() {"dgm", _
                          "http://schemas.openxmlformats.org/drawingml/2006/diagram"}, _
            New String() {"pic", _
                          "http://schemas.openxmlformats.org/drawingml/2006/picture"}, _
            New String() {"xdr", _
                          "http://schemas.openxmlformats.org/drawingml/2006/spreadsheetDrawing"}, _
            New String() {"a14", _
                          "http://schemas.microsoft.com/office/drawing/2010/main"}}


#End Region

    ''' <summary>
    ''' The returned type must match the class named in OfficeAppClassName.
    ''' </summary>
    Public Shared Function GetOfficeType() As Type
        Return GetType(clsExcelWindow)
    End Function

    Public Sub New()
    End Sub
End Class
