Imports Microsoft.Office.Interop

''' <summary>
''' Base of every Excel task: the Excel window of the running task and the helpers the marks
''' share to read and compare what the learner did in Excel.
''' </summary>
Public MustInherit Class clsExcelQuest
    Inherits clsOfficeQuest

#Region "プロパティ & フィールド"

    ''' <summary>The Excel window of the running task.</summary>
    Protected ReadOnly Property _Excel() As clsExcelWindow
        Get
            Return CType(_Office, clsExcelWindow)
        End Get
    End Property

    ''' <summary>What CompRange compares; the value of the cells is never compared.</summary>
    <Flags()>
    Public Enum CompRangeStatuses
        NumberFormat = 1
        Alignment = 2
        Font = 4
        Border = 8
        Interior = 16
        All = NumberFormat Or Alignment Or Font Or Border Or Interior
    End Enum

#End Region

#Region "CustomMargin"

    ''' <summary>
    ''' Saves Excel's options (clsMos.OfficeOptionsKey, where the custom margins live) before a
    ''' task and puts them back after it.
    ''' </summary>
    Public Class CustomMargin
        Private _Saved As Dictionary(Of String, Object)

        ''' <summary>Saves the current options when flag is True.</summary>
        Public Sub Escape(ByVal flag As Boolean)
            If Not flag Then Exit Sub
            _Saved = New Dictionary(Of String, Object)
            Using key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(clsMos.OfficeOptionsKey)
                If key Is Nothing Then Exit Sub
                For Each name As String In key.GetValueNames()
                    _Saved(name) = key.GetValue(name)
                Next
            End Using
        End Sub

        ''' <summary>Puts the saved options back; values added since are removed.</summary>
        Public Sub Restore()
            If _Saved Is Nothing Then Exit Sub
            Using key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(clsMos.OfficeOptionsKey)
                For Each name As String In key.GetValueNames()
                    If Not _Saved.ContainsKey(name) Then key.DeleteValue(name)
                Next
                For Each pair In _Saved
                    key.SetValue(pair.Key, pair.Value)
                Next
            End Using
            _Saved = Nothing
        End Sub
    End Class

#End Region

#Region "ブックの XML (WriteExcelXML, DeleteExcelXML)"

    ''' <summary>
    ''' Saves a copy of the active workbook as .xlsx and unpacks it into a temporary folder.
    ''' Returns the folder, or "" on any failure. The open workbook is left as it is.
    ''' </summary>
    Public Shared Function WriteExcelXML(ByVal app As Excel.Application) As String
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Dim file As String = folder & ".xlsx"
        Try
            app.ActiveWorkbook.SaveCopyAs(file)
            IO.Compression.ZipFile.ExtractToDirectory(file, folder)
            Return folder
        Catch ex As Exception
            DeleteExcelXML(folder)
            Return ""
        Finally
            If IO.File.Exists(file) Then IO.File.Delete(file)
        End Try
    End Function

    ''' <summary>Deletes a folder written by WriteExcelXML; "" does nothing.</summary>
    Public Shared Sub DeleteExcelXML(ByVal path As String)
        If String.IsNullOrEmpty(path) Then Exit Sub
        Try
            If IO.Directory.Exists(path) Then IO.Directory.Delete(path, True)
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "比較ヘルパー"

    ''' <summary>A1 address, column first; absCol and absRow put "$" before the column and the row.</summary>
    Public Shared Function GetRangeString(ByVal col As Integer, ByVal row As Integer, Optional ByVal absCol As Boolean = False, Optional ByVal absRow As Boolean = False) As String
        Dim name As String = ""
        Do While col > 0
            name = ChrW(65 + (col - 1) Mod 26) & name
            col = (col - 1) \ 26
        Loop
        Return If(absCol, "$", "") & name & If(absRow, "$", "") & row
    End Function

    ''' <summary>Compares a comment's text with the expected body, without the "Author:" prefix.</summary>
    Public Shared Function CompComment(ByVal commentText As String, ByVal expected As String) As Boolean
        Dim idx As Integer = commentText.IndexOf(":")
        Return commentText.Substring(idx + 1).Trim = expected.Trim
    End Function

    ''' <summary>True when the two ranges agree on the formatting selected by what.</summary>
    Protected Function CompRange(ByVal r1 As Object, ByVal r2 As Object, ByVal what As CompRangeStatuses) As Boolean
        Dim pairs As New List(Of Object())
        If (what And CompRangeStatuses.NumberFormat) <> 0 Then pairs.Add({r1.NumberFormat, r2.NumberFormat})
        If (what And CompRangeStatuses.Alignment) <> 0 Then
            pairs.Add({r1.HorizontalAlignment, r2.HorizontalAlignment})
            pairs.Add({r1.VerticalAlignment, r2.VerticalAlignment})
            pairs.Add({r1.WrapText, r2.WrapText})
            pairs.Add({r1.ShrinkToFit, r2.ShrinkToFit})
            pairs.Add({r1.IndentLevel, r2.IndentLevel})
        End If
        If (what And CompRangeStatuses.Font) <> 0 Then
            For Each name As String In {"Name", "Size", "Bold", "Italic", "Color", "Underline"}
                pairs.Add({CallByName(r1.Font, name, CallType.Get), CallByName(r2.Font, name, CallType.Get)})
            Next
        End If
        If (what And CompRangeStatuses.Border) <> 0 Then
            For index As Integer = Excel.XlBordersIndex.xlEdgeLeft To Excel.XlBordersIndex.xlInsideHorizontal
                Dim b1 As Object = r1.Borders(index), b2 As Object = r2.Borders(index)
                pairs.Add({b1.LineStyle, b2.LineStyle})
                pairs.Add({b1.Weight, b2.Weight})
                pairs.Add({b1.Color, b2.Color})
            Next
        End If
        If (what And CompRangeStatuses.Interior) <> 0 Then
            pairs.Add({r1.Interior.Color, r2.Interior.Color})
            pairs.Add({r1.Interior.Pattern, r2.Interior.Pattern})
        End If
        Return pairs.All(Function(p) Object.Equals(p(0), p(1)))
    End Function

    ''' <summary>True when v2 carries the same data validation as v1; False, never an error, when it has none.</summary>
    Protected Function CompValidation(ByVal v1 As Excel.Validation, ByVal v2 As Excel.Validation) As Boolean
        Try
            Return Object.Equals(v1.Type, v2.Type) AndAlso Object.Equals(v1.Operator, v2.Operator) AndAlso
                Object.Equals(v1.Formula1, v2.Formula1) AndAlso Object.Equals(v1.Formula2, v2.Formula2)
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>True when sheet, shown in win, is in view. The active sheet is put back afterwards.</summary>
    Protected Function CompWindowView(ByVal win As Excel.Window, ByVal sheet As Excel._Worksheet, ByVal view As Excel.XlWindowView) As Boolean
        Dim active As Object = win.ActiveSheet
        Try
            sheet.Activate()
            Return win.View = view
        Finally
            active.Activate()
        End Try
    End Function

    ''' <summary>True when both values show the same text.</summary>
    Protected Function CompStringProperty(ByVal a As Object, ByVal b As Object) As Boolean
        Return a IsNot Nothing AndAlso b IsNot Nothing AndAlso CStr(a) = CStr(b)
    End Function

    ''' <summary>The arguments of the call to funcName in formula, or Nothing when there is none.</summary>
    Protected Function getArgList(ByVal funcName As String, ByVal formula As String) As String()
        Dim start As Integer = formula.IndexOf(funcName & "(", StringComparison.OrdinalIgnoreCase)
        If start < 0 Then Return Nothing
        Dim args As New List(Of String)
        Dim depth As Integer = 0, begin As Integer = start + funcName.Length + 1
        For i As Integer = begin To formula.Length - 1
            Select Case formula(i)
                Case "("c
                    depth += 1
                Case ","c, ")"c
                    If depth = 0 Then
                        args.Add(formula.Substring(begin, i - begin).Trim())
                        begin = i + 1
                        If formula(i) = ")"c Then Return args.ToArray()
                    ElseIf formula(i) = ")"c Then
                        depth -= 1
                    End If
            End Select
        Next
        Return Nothing
    End Function

    ''' <summary>True when both lists hold the same items, in any order (case is ignored).</summary>
    Protected Function isSameList(ByVal expected As String(), ByVal actual As String()) As Boolean
        If expected Is Nothing OrElse actual Is Nothing OrElse expected.Length <> actual.Length Then Return False
        Return expected.OrderBy(Function(s) s.ToUpperInvariant()).SequenceEqual(actual.OrderBy(Function(s) s.ToUpperInvariant()), StringComparer.OrdinalIgnoreCase)
    End Function

    ''' <summary>A document property's value as text, or Nothing when the property is absent.</summary>
    Protected Function GetDocumentPropertyValue(ByVal props As Object, ByVal name As String) As String
        Try
            Return CStr(props(name).Value)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

#End Region

End Class
