' Marking routines for a set of Excel exercises. Each class inherits clsExcelQuest and overrides
' Mark1 and Mark2, which inspect the workbook open in _Excel.App: sheets, tabs, hyperlinks,
' formatting, names, validation, charts, views and table filters. Each routine creates its own
' clsResult, adds one Boolean per check, and returns IsRight as its verdict. Any exception inside
' its Try is recorded as a single False rather than propagated. Q4_13.Mark2 also reads the chart
' XML from a folder produced by WriteExcelXML and removes that folder in a Finally block, and
' Q4_14 turns off full-screen display when the exercise closes.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports System.Xml
Public Class Q4_07
    Inherits clsExcelQuest

    ''' <summary>
    ''' Passes only if the sheet directly after "1-C" is a worksheet named "1-A (2)" and matches
    ''' "1-A" cell block by block, in both formatting (CompRange) and displayed text.
    ''' </summary>
    Protected Overrides Function Mark1() As Boolean
        Dim rst As New clsResult

        Try
            Dim good As Boolean = False
            Dim wb As Excel.Workbook = _Excel.App.ActiveWorkbook
            Dim shA As Excel._Worksheet = _Excel.App.ActiveWorkbook.Sheets("1-A")
            Dim shNew As Excel._Worksheet
            ' With fewer than four sheets the copy cannot be present, so False is added here and
            ' good also stays False.
            If wb.Sheets.Count >= 4 Then
                ' Only the first sheet named "1-C" is examined, because both branches below leave
                ' the loop. If no sheet is named "1-C", good stays False.
                For Each sh As Excel.Worksheet In wb.Sheets
                    '1-Cシートの場合
                    If sh.Name = "1-C" And sh.Type = Excel.XlSheetType.xlWorksheet Then
                        If IsNothing(sh.Next) = False Then
                            shNew = CType(sh.Next, Excel._Worksheet)
                            If shNew.Type = Excel.XlSheetType.xlWorksheet _
                                And shNew.Name = "1-A (2)" Then
                                good = True
                                '1-Aと1-A (2)比較
                                For i As Integer = 1 To 23 Step 3
                                    For j As Integer = 1 To 3
                                        Dim str As String = GetRangeString(j, i)
                                        rst.AddResult(CompRange(shA.Range(str), shNew.Range(str), CompRangeStatuses.All))
                                        rst.AddResult(CStr(shA.Range(str).Text) = CStr(shNew.Range(str).Text))
                                    Next
                                Next
                                Exit For
                            Else
                                ' A sheet after "1-C" that is not the expected copy ends the
                                ' search with good still False.
                                Exit For
                            End If
                        End If
                    End If
                Next
            Else
                rst.AddResult(False)
            End If
            rst.AddResult(good)

        Catch ex As Exception
            rst.AddResult(False)
        End Try

        Return rst.IsRight
    End Function

    ''' <summary>
    ''' Only "1-B" may carry a tab colour, given as index 33 with no theme colour. The other two
    ''' tabs must have none.
    ''' </summary>
    Protected Overrides Function Mark2() As Boolean
        Dim rst As New clsResult

        Try
            Dim tabA As Excel.Tab = CType(_Excel.App.ActiveWorkbook.Sheets("1-A"), Excel._Worksheet).Tab
            Dim tabB As Excel.Tab = CType(_Excel.App.ActiveWorkbook.Sheets("1-B"), Excel._Worksheet).Tab
            Dim tabC As Excel.Tab = CType(_Excel.App.ActiveWorkbook.Sheets("1-C"), Excel._Worksheet).Tab

            rst.AddResult(tabB.ColorIndex = 33)
            rst.AddResult(tabB.ThemeColor = 0)

            ' 1-A and 1-C must have no tab colour.
            rst.AddResult(tabA.ColorIndex = Excel.XlColorIndex.xlColorIndexNone)
            rst.AddResult(tabA.ThemeColor = 0)

            rst.AddResult(tabC.ColorIndex = Excel.XlColorIndex.xlColorIndexNone)
            rst.AddResult(tabC.ThemeColor = 0)

        Catch ex As Exception
            rst.AddResult(False)
        End Try

        Return rst.IsRight
    End Function

End Class

Public Class Q4_08
    Inherits clsExcelQuest

    ''' <summary>
    ''' The hyperlink must sit in A12 alone. It is checked for its display text, a target inside the
    ''' workbook beginning with the sheet "チェック表", and its ScreenTip.
    ''' </summary>
    Protected Overrides Function Mark1() As Boolean
        Dim rst As New clsResult

        Try
            Dim sh As Excel._Worksheet = _Excel.App.ActiveWorkbook.Worksheets("成分表")

            rst.AddResult(CStr(sh.Range("A12").Text) = "※チェック表を参照する")
            ' Hyperlinks(1) on a cell with no link raises an error, and the Catch turns that into
            ' a failure.
            rst.AddResult(BeginWith(sh.Range("A12").Hyperlinks(1).SubAddress, "チェック表"))
            rst.AddResult(CompStr(sh.Range("A12").Hyperlinks(1).ScreenTip, "チェック表を表示"))
            ' The neighbouring cells must have no hyperlinks, so a link applied to a wider range
            ' fails.
            rst.AddResult(sh.Range("A11").Hyperlinks.Count = 0)
            rst.AddResult(sh.Range("A13").Hyperlinks.Count = 0)
            rst.AddResult(sh.Range("B12").Hyperlinks.Count = 0)

        Catch ex As Exception
            rst.AddResult(False)
        End Try

        Return rst.IsRight
    End Function

    ''' <summary>
    ''' Requires that every comment on the sheet has been removed and that H7 displays exactly
    ''' "DHA".
    ''' </summary>
    Protected Overrides Function Mark2() As Boolean
        Dim rst As New clsResult

        Try
            Dim sh As Excel._Worksheet = _Excel.App.ActiveWorkbook.Sheets("成分表")

            rst.AddResult(sh.Comments.Count = 0)
            rst.AddResult(CStr(sh.Range("H7").Text) = "DHA")

        Catch ex As Exception
            rst.AddResult(False)
        End Try

        Return rst.IsRight
    End Function

End Class

Public Class Q4_09
    Inherits clsExcelQuest

    ''' <summary>
    ''' Compares the displayed text of 32 cells with ary. Element i is read from row i + 3, column
    ''' (i Mod 8) + 1. For example, i = 0 reads row 3, column 1 ("伝票№"), and i = 9 reads row 12,
    ''' column 2.
    ''' </summary>
    Protected Overrides Function Mark1() As Boolean
        Dim rst As New clsResult

        Try
            Dim sh As Excel._Worksheet = _Excel.App.ActiveWorkbook.Sheets("東日本")
            Dim ary As String() = { _
                "伝票№", "2011/4/1", "東京", "金田良子", "デジタルカメラ活用", "1,000", "60", "25,000", "122", _
                "2011/4/2", "埼玉", "山崎健一", "はじめてでもわかるJava入門", "2,800", "15", "27,000", "112", _
                "2011/4/14", "埼玉", "牧野聡子", "事例で学ぶ個人情報保護", "2,000", "20", "54,000", "123", _
                "2011/4/24", "新潟", "近藤次郎", "はじめてでもわかるJava入門", "2,800", "10", "2,149,000"}

            For i As Integer = 0 To ary.Length - 1
                rst.AddResult((CStr(CType(sh.Cells(i + 3, i Mod 8 + 1), Excel.Range).Text) = ary(i)))
            Next

        Catch ex As Exception
            rst.AddResult(False)
        End Try

        Return rst.IsRight
    End Function

    ''' <summary>
    ''' Fails if a sheet named "全国" exists, and otherwise requires both "東日本" and "西日本" to be
    ''' present.
    ''' </summary>
    Protected Overrides Function Mark2() As Boolean
        Dim rst As New clsResult

        Try
            With _Excel.App.ActiveWorkbook
                Dim intBook As Integer = 0
                For Each sh As Excel.Worksheet In .Worksheets
                    If sh.Name = "東日本" Or sh.Name = "西日本" Then
                        ' Duplicate sheet names are impossible in Excel, so a count of 2 means
                        ' both sheets exist.
                        intBook += 1
                    End If
                    If sh.Name = "全国" Then
                        ' Finding "全国" adds a failing result, and leaving the loop stops the count
                        ' at that point.
                        rst.AddResult(False)
                        Exit For
                    End If
                Next
                rst.AddResult(intBook >= 2)
            End With

        Catch ex As Exception
            rst.AddResult(False)
        End Try

        Return rst.IsRight
    End Function

End Class

Public Class Q4_10
    Inherits clsExcelQuest

    ''' <summary>
    ''' Checks wrapping by area. Every area listed in a single check must share the same WrapText
    ''' value, because a range with mixed settings does not convert to one Boolean; the resulting
    ''' exception fails the method in the Catch.
    ''' </summary>
    Protected Overrides Function Mark1() As Boolean
        Dim rst As New clsResult

        Try
            Dim sh As Excel._Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)
            rst.AddResult(CBool(sh.Range("C4:C31").WrapText))
            ' These cells must not wrap. Together with the other two lines, this checks that
            ' wrapping was applied to exactly the C column body and the D rows named in the other
            ' checks.
            rst.AddResult(CBool(sh.Range("B4:B31,C3,C32,D5:D11,D16:D19,D24:D31").WrapText) = False)
            rst.AddResult(CBool(sh.Range("D4,D12:D15,D20:D23").WrapText))

        Catch ex As Exception
            rst.AddResult(False)
        End Try

        Return rst.IsRight
    End Function

    Protected Overrides Function Mark2() As Boolean
        Dim rst As New clsResult

        Try
            Dim sh As Excel._Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)
            ' The body of columns C to E must be top-aligned. The surrounding column B, header row
            ' 3, row 32 and column F must stay vertically centred.
            rst.AddResult(CInt(sh.Range("C4:E31").VerticalAlignment) = Excel.XlVAlign.xlVAlignTop)
            rst.AddResult(CInt(sh.Range("B4:B31,C3:E3,C32:E32,F4:F31").VerticalAlignment) = Excel.XlVAlign.xlVAlignCenter)

        Catch ex As Exception
            rst.AddResult(False)
        End Try

        Return rst.IsRight
    End Function

End Class

Public Class Q4_11
    Inherits clsExcelQuest

    ''' <summary>
    ''' F1 and F2 must each be merged with the cell to their right and centred. The address checks
    ''' make sure the merge area is exactly two cells starting at F.
    ''' </summary>
    Protected Overrides Function Mark1() As Boolean
        Dim rst As New clsResult

        Try
            Dim sh As Excel._Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)
            rst.AddResult(sh.Range("F1").MergeArea.Count = 2)
            rst.AddResult(CInt(sh.Range("F1").MergeArea.HorizontalAlignment) = Excel.XlHAlign.xlHAlignCenter)
            rst.AddResult(CBool(sh.Range("F1:G1").MergeCells))
            rst.AddResult(sh.Range("F2").MergeArea.Count = 2)
            rst.AddResult(CInt(sh.Range("F2").MergeArea.HorizontalAlignment) = Excel.XlHAlign.xlHAlignCenter)
            rst.AddResult(CBool(sh.Range("F2:G2").MergeCells))

            rst.AddResult(sh.Range("F1").MergeArea.Address() = "$F$1:$G$1")
            rst.AddResult(sh.Range("F2").MergeArea.Address() = "$F$2:$G$2")

        Catch ex As Exception
            rst.AddResult(False)
        End Try

        Return rst.IsRight
    End Function

    Protected Overrides Function Mark2() As Boolean
        Dim rst As New clsResult

        Try
            Dim bk As Excel.Workbook = _Excel.App.ActiveWorkbook
            ' Value returns the name's reference formula as a string, so this compares the exact
            ' sheet and absolute address the name refers to.
            rst.AddResult(bk.Names.Item("基本給").Value = "=Sheet1!$E$5:$E$15")

        Catch ex As Exception
            rst.AddResult(False)
        End Try

        Return rst.IsRight
    End Function

End Class

Public Class Q4_12
    Inherits clsExcelQuest

    ''' <summary>
    ''' Checks that the validation rule of 講座一覧!B4 was copied to 開始日一覧!B4:B38 and nowhere beyond it.
    ''' It also checks that the cells kept their own formatting and content, and that the fill
    ''' alternates between even and odd rows.
    ''' </summary>
    Protected Overrides Function Mark1() As Boolean
        Dim rst As New clsResult

        Try
            Dim sh As Excel._Worksheet = _Excel.App.ActiveWorkbook.Sheets("講座一覧")
            Dim sh2 As Excel._Worksheet = _Excel.App.ActiveWorkbook.Sheets("開始日一覧")

            rst.AddResult(CompValidation(sh.Range("B4").Validation, sh2.Range("B4:B38").Validation))
            ' The cells just outside B4:B38, on every side, must not carry the same validation.
            rst.AddResult(CompValidation(sh.Range("B4").Validation, sh2.Range("B3").Validation) = False)
            rst.AddResult(CompValidation(sh.Range("B4").Validation, sh2.Range("B39").Validation) = False)
            rst.AddResult(CompValidation(sh.Range("B4").Validation, sh2.Range("A4").Validation) = False)
            rst.AddResult(CompValidation(sh.Range("B4").Validation, sh2.Range("C38").Validation) = False)

            ' Samples rows 4, 8, …, 36. Each must differ in formatting from the source cell,
            ' because only the validation should be pasted, and each must remain empty.
            For i As Integer = 4 To 38 Step 4
                rst.AddResult(CompRange(sh.Range("B" & i), sh2.Range("B" & i), CompRangeStatuses.All) = False)
                rst.AddResult(CStr(sh2.Range("B" & i).Text) = "")
            Next

            ' Even rows 4 to 38 must keep one fill colour, and odd rows 5 to 37 the other.
            For i As Integer = 4 To 38 Step 2
                rst.AddResult(CInt(sh2.Range("B" & i).Interior.Color) = 14610923)
            Next

            For i As Integer = 5 To 38 Step 2
                rst.AddResult(CInt(sh2.Range("B" & i).Interior.Color) = 16777215)
            Next

        Catch ex As Exception
            rst.AddResult(False)
        End Try

        Return rst.IsRight
    End Function

    Protected Overrides Function Mark2() As Boolean
        Dim rst As New clsResult

        Try
            Dim bk As Excel.Workbook = _Excel.App.ActiveWorkbook
            ' The name "講座詳細" must refer to exactly 講座一覧!$B$4:$H$38.
            rst.AddResult(bk.Names.Item("講座詳細").Value = "=講座一覧!$B$4:$H$38")

            Dim nameFlg As Boolean = False
            ' The search goes through NameLocal so that a name "講座" can be detected as absent
            ' without Item raising an error. Its presence fails the check.
            For Each nm As Excel.Name In bk.Names
                If nm.NameLocal = "講座" Then
                    nameFlg = True
                    Exit For
                End If
            Next
            rst.AddResult(nameFlg = False)

        Catch ex As Exception
            rst.AddResult(False)
        End Try

        Return rst.IsRight
    End Function

End Class

Public Class Q4_13
    Inherits clsExcelQuest

    Protected Overrides Function Mark1() As Boolean
        Dim rst As New clsResult

        Try
            Dim sh As Excel._Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)
            ' The first shape on the first sheet is taken as the chart. A sheet without shapes, or
            ' one whose first shape is not a chart, raises an error and fails.
            Dim chart As Excel._Chart = CType(CType(sh.Shapes.Item(1).OLEFormat.Object, Excel.ChartObject).Chart, Excel._Chart)
            rst.AddResult(CInt(chart.ChartStyle) = 38)

        Catch ex As Exception
            rst.AddResult(False)
        End Try

        Return rst.IsRight
    End Function

    ''' <summary>
    ''' Reads the chart definition from the workbook's XML, because it is checked at that level
    ''' rather than through the object model. Passes if any value axis is positioned at the bottom
    ''' ("b") and has the title text "身長".
    ''' </summary>
    Protected Overrides Function Mark2() As Boolean
        Dim rst As New clsResult
        ' Initialised before the Try so that the Finally block always has a path to pass to
        ' DeleteExcelXML.
        Dim PathUnzip As String = ""

        Try
            Dim docXml As XmlDocument
            Dim nsmgr As XmlNamespaceManager
            Dim nodePos, nodeText As XmlNode

            Try
                '一時ファイル格納フォルダの作成
                docXml = New XmlDocument
                nsmgr = New XmlNamespaceManager(docXml.NameTable)
                ' The c: and a: prefixes used in the XPath queries below resolve only through the
                ' namespaces registered on nsmgr.
                clsXml.AddNamespace(nsmgr)
                PathUnzip = WriteExcelXML(_Excel.App)
                ' An empty path means the XML could not be written. Returning here still runs the
                ' Finally block.
                If PathUnzip.Length <= 0 Then
                    Return (False)
                End If

                'Chart1.xmlを読み込み
                docXml.LoadXml(My.Computer.FileSystem.ReadAllText(System.IO.Path.Combine(PathUnzip, "xl\charts\chart1.xml")))

                Dim sFlg As Boolean = False
                For Each node As System.Xml.XmlNode In docXml.SelectNodes("//c:valAx", nsmgr)
                    'c:valAx のaxPos値を確認し、位置が下"b"の項目名が、"身長"であることを確認する
                    Dim rstCell As New clsResult
                    nodePos = node.SelectSingleNode("./c:axPos", nsmgr)
                    ' A title made of several runs or paragraphs matches only through the first
                    ' node found.
                    nodeText = node.SelectSingleNode("./c:title/c:tx/c:rich/a:p/a:r/a:t", nsmgr)
                    ' An axis without axPos gives Nothing here, so reading its attribute throws
                    ' and the inner Catch fails the method.
                    rstCell.AddResult(nodePos.Attributes("val").Value = "b")
                    rstCell.AddResult(nodeText IsNot Nothing AndAlso nodeText.InnerText = "身長")
                    If rstCell.IsRight Then
                        sFlg = True
                        Exit For
                    End If
                Next
                rst.AddResult(sFlg)

            Catch ex As Exception
                rst.AddResult(False)
            End Try

        Finally
            '一時ファイル格納フォルダの削除
            DeleteExcelXML(PathUnzip)
        End Try

        Return (rst.IsRight)
    End Function

End Class

Public Class Q4_14
    Inherits clsExcelQuest

    ''' <summary>
    ''' Full-screen display is switched off before the base close logic runs, so the setting left by
    ''' this exercise does not remain in the Excel instance.
    ''' </summary>
    Public Overrides Sub AfterClose()
        _Excel.App.DisplayFullScreen = False
        MyBase.AfterClose()
    End Sub

    Protected Overrides Function Mark1() As Boolean
        Dim rst As New clsResult

        Try
            Dim win As Excel.Window = _Excel.App.ActiveWindow
            ' Passes only when the active window is back in normal view, not page layout or page
            ' break preview.
            rst.AddResult(win.View = Excel.XlWindowView.xlNormalView)

        Catch ex As Exception
            rst.AddResult(False)
        End Try

        Return rst.IsRight
    End Function

    Protected Overrides Function Mark2() As Boolean
        Dim rst As New clsResult

        Try
            ' Examines the first table on the first sheet. Filters(n) indexes columns within the
            ' table, not the worksheet.
            Dim lst As Excel.ListObject = CType(_Excel.App.ActiveWorkbook.Sheets(1), Excel._Worksheet).ListObjects(1)

            rst.AddResult(lst.AutoFilter.FilterMode)
            ' Column 4 must be filtered on the single value "パリ".
            rst.AddResult(lst.AutoFilter.Filters(4).Count = 1)
            rst.AddResult(CStr(lst.AutoFilter.Filters(4).Criteria1) = "=パリ")
            ' Column 5 must use two criteria, one for each of the four- and five-star values, so
            ' that both values are included.
            rst.AddResult(lst.AutoFilter.Filters(5).Count = 2)
            rst.AddResult(CStr(lst.AutoFilter.Filters(5).Criteria1) = "=★★★★")
            rst.AddResult(CStr(lst.AutoFilter.Filters(5).Criteria2) = "=★★★★★")

        Catch ex As Exception
            rst.AddResult(False)
        End Try

        Return rst.IsRight
    End Function

End Class
