' Stand-in for Office's shared object model (Microsoft.Office.Core): no Office runs here. Plain
' objects for command bars, SmartArt, text, picture effects, document properties and the
' document inspectors; nothing in this namespace is named Shape or Excel.
Namespace Microsoft.Office.Core

    ''' <summary>Stand-in for Office's CommandBars.</summary>
    Public Class CommandBars
        Private ReadOnly Bars As New Dictionary(Of String, CommandBar) From {{"Clip Art", New CommandBar}}
        Public Function Item(Index As Object) As CommandBar
            ' Any bar name but the one listed throws here, and so does a number, unlike Office,
            ' which holds many bars and takes either.
            Return Bars(CStr(Index))
        End Function
    End Class

    ''' <summary>Stand-in for Office's CommandBar.</summary>
    Public Class CommandBar
        Public Property Visible As Boolean = True
    End Class

    ''' <summary>Stand-in for Office's SmartArt.</summary>
    Public Class SmartArt
        Public Property Layout As New SmartArtLayout
        Public Property QuickStyle As New SmartArtQuickStyle
        Public Property Color As New SmartArtColor
        Public Property Reverse As MsoTriState
        Public ReadOnly Property Nodes As New SmartArtNodes
    End Class

    ''' <summary>Stand-in for Office's SmartArtLayout.</summary>
    Public Class SmartArtLayout
        Public Property Name As String = ""
    End Class

    ''' <summary>Stand-in for Office's SmartArtQuickStyle.</summary>
    Public Class SmartArtQuickStyle
        Public Property Name As String = ""
    End Class

    ''' <summary>Stand-in for Office's SmartArtColor.</summary>
    Public Class SmartArtColor
        Public Property Name As String = ""
    End Class

    ''' <summary>Stand-in for Office's SmartArtNodes.</summary>
    Public Class SmartArtNodes
        Private ReadOnly List As New List(Of SmartArtNode)
        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(Index As Object) As SmartArtNode
            Get
                Return List(CInt(Index) - 1)
            End Get
        End Property
        Public Function Add() As SmartArtNode
            Dim n As New SmartArtNode
            List.Add(n)
            Return n
        End Function
    End Class

    ''' <summary>Stand-in for Office's SmartArtNode.</summary>
    Public Class SmartArtNode
        Public ReadOnly Property TextFrame2 As New TextFrame2
    End Class

    ''' <summary>Stand-in for Office's TextFrame2.</summary>
    Public Class TextFrame2
        Public ReadOnly Property TextRange As New TextRange2
    End Class

    ''' <summary>Stand-in for Office's TextRange2.</summary>
    Public Class TextRange2
        Public Property Text As String = ""
    End Class

    ''' <summary>Stand-in for Office's PictureEffects, in the order they were inserted.</summary>
    Public Class PictureEffects
        Implements IEnumerable
        Private ReadOnly List As New List(Of PictureEffect)
        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(Index As Object) As PictureEffect
            Get
                Return List(CInt(Index) - 1)
            End Get
        End Property
        Public Function Insert(EffectType As MsoPictureEffectType) As PictureEffect
            Dim e As New PictureEffect(EffectType)
            List.Add(e)
            Return e
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.ToList().GetEnumerator()
        End Function
    End Class

    ''' <summary>Stand-in for Office's PictureEffect: its parameters follow its type.</summary>
    Public Class PictureEffect
        Friend Sub New(type As MsoPictureEffectType)
            Me.Type = type
            Dim names As String() = {}
            ' Any other effect type gets no parameters here, so every lookup on it throws, unlike
            ' Office, where each effect type has its own parameters.
            If type = MsoPictureEffectType.msoEffectBrightnessContrast Then names = {"Brightness", "Contrast"}
            If type = MsoPictureEffectType.msoEffectSharpenSoften Then names = {"SharpenSoften"}
            EffectParameters = New EffectParameters(names)
        End Sub
        Public ReadOnly Property Type As MsoPictureEffectType
        Public ReadOnly Property EffectParameters As EffectParameters
    End Class

    ''' <summary>Stand-in for Office's EffectParameters; an unknown name throws.</summary>
    Public Class EffectParameters
        Private ReadOnly List As New Dictionary(Of String, EffectParameter)
        Friend Sub New(names As String())
            For Each n In names
                List(n) = New EffectParameter
            Next
        End Sub
        Public Function Item(Index As Object) As EffectParameter
            ' Only a name works as the index here, unlike Office, which also takes a number.
            Return List(CStr(Index))
        End Function
    End Class

    ''' <summary>Stand-in for Office's EffectParameter.</summary>
    Public Class EffectParameter
        Public Property Value As Object = 0.0
    End Class

    ''' <summary>Stand-in for Office's DocumentProperties; a missing name throws.</summary>
    Public Class DocumentProperties
        Private ReadOnly List As New Dictionary(Of String, DocumentProperty)(StringComparer.OrdinalIgnoreCase)
        Friend Sub New(builtin As Boolean)
            If builtin Then
                ' Only these nine built-in names exist here, so others that Office has, such as
                ' "Creation date", throw.
                For Each n In {"Title", "Subject", "Author", "Keywords", "Comments", "Last author", "Category", "Company", "Manager"}
                    Add(n, False, 4, "")
                Next
            End If
        End Sub
        Default Public ReadOnly Property Item(Index As Object) As DocumentProperty
            Get
                Return List(CStr(Index))
            End Get
        End Property
        Public Function Add(Name As String, LinkToContent As Boolean, Optional Type As Object = Nothing, Optional Value As Object = Nothing) As DocumentProperty
            Dim p As New DocumentProperty With {.Name = Name, .Value = Value}
            List(Name) = p
            Return p
        End Function
        Friend Function AnySet() As Boolean
            Return List.Values.Any(Function(p) p.Value IsNot Nothing AndAlso CStr(p.Value) <> "")
        End Function
    End Class

    ''' <summary>Stand-in for Office's DocumentProperty.</summary>
    Public Class DocumentProperty
        Public Property Name As String
        Public Property Value As Object
    End Class

    ''' <summary>Stand-in for Office's DocumentInspectors: 1 document properties, 2 comments, 3 headers and footers.</summary>
    Public Class DocumentInspectors
        Private ReadOnly Book As Microsoft.Office.Interop.Excel.Workbook
        Friend Sub New(book As Microsoft.Office.Interop.Excel.Workbook)
            Me.Book = book
        End Sub
        Default Public ReadOnly Property Item(Index As Object) As DocumentInspector
            Get
                If CInt(Index) < 1 OrElse CInt(Index) > 3 Then Throw New ArgumentOutOfRangeException("Index")
                Return New DocumentInspector(Book, CInt(Index))
            End Get
        End Property
    End Class

    ''' <summary>Stand-in for Office's DocumentInspector: it looks at the workbook's state.</summary>
    Public Class DocumentInspector
        Private ReadOnly Book As Microsoft.Office.Interop.Excel.Workbook
        Private ReadOnly Kind As Integer
        Friend Sub New(book As Microsoft.Office.Interop.Excel.Workbook, kind As Integer)
            Me.Book = book
            Me.Kind = kind
        End Sub
        Public Sub Inspect(ByRef Status As MsoDocInspectorStatus, ByRef Results As String)
            Dim sheets = Book.SheetList.OfType(Of Microsoft.Office.Interop.Excel._Worksheet)()
            Dim found As Boolean
            Select Case Kind
                Case 1 : found = CType(Book.BuiltinDocumentProperties, DocumentProperties).AnySet()
                Case 2 : found = sheets.Any(Function(s) s.Comments.Count > 0)
                Case Else
                    found = sheets.Any(Function(s) {s.PageSetup.LeftHeader, s.PageSetup.CenterHeader, s.PageSetup.RightHeader, s.PageSetup.LeftFooter, s.PageSetup.CenterFooter, s.PageSetup.RightFooter}.Any(Function(t) t <> ""))
            End Select
            Status = If(found, CType(1, MsoDocInspectorStatus), MsoDocInspectorStatus.msoDocInspectorStatusDocOk)
            Results = If(found, "found", "")
        End Sub
    End Class

End Namespace
