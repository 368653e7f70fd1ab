' Grading checks for four Excel exercises, each class examining the live Excel session through the
' Interop object model. Each MarkN builds a clsResult, adds one Boolean per check, and returns its
' IsRight. Any Interop exception, such as a missing sheet name, is caught and recorded as a False
' result. Q1_05 also opens a second workbook next to the exercise file, and Q1_08 inspects drawing
' XML written out from the workbook.
Imports Microsoft.Office.Interop.Excel

Public Class Q1_05
    Inherits clsExcelQuest

    ''' <summary>
    ''' File name of the second workbook, which AfterOpen opens from the study folder and Mark2
    ''' finds by matching Workbook.Name.
    ''' </summary>
    Private Shared _OtherFileName As String = "飲料ギフト売上表.xlsx"

    Public Sub New()
    End Sub

	Public Overrides Sub AfterOpen()
        ' Opens the second workbook before the base AfterOpen runs, so both workbooks are in
        ' _Excel.App.Workbooks when marking starts.
        _Excel.OpenFile(IO.Path.Combine(StudyWorkFolderPath, _OtherFileName))
        MyBase.AfterOpen()
    End Sub

	Public Overrides Sub AfterLoad()
        _Excel.SetForeground()
        MyBase.AfterLoad()
    End Sub

    Protected Overrides Function Mark1() As Boolean
        Dim res As New clsResult
        Try
            Dim org As Workbook = Nothing
            ' Finds the exercise workbook by exact name among every open workbook; if no name
            ' matches, org stays Nothing and a single False is recorded.
            For Each wk As Workbook In _Excel.App.Workbooks
                If wk.Name = _ExamQuest.FileName Then
                    org = wk
                    Exit For
                End If
            Next

            If Not IsNothing(org) Then
                Dim ws As Worksheet = org.Sheets("関西")
                ' B12 must hold exactly the formula =B4/$J4, compared as text, so an equivalent
                ' formula with different anchoring does not match.
                res.AddResult((CStr(ws.Range("B12").Formula) = "=B4/$J4"))
                For r As Integer = 12 To 16
                    For c As Integer = 2 To 10
                        ' Skips only B12: the Or is true for every other cell, so the rest of
                        ' B12:J16 (rows 12-16, columns 2-10) must have an empty formula.
                        If Not (r = 12) Or Not (c = 2) Then
                            res.AddResult((CStr(ws.Cells(r, c).Formula) = ""))
                        End If
                    Next
                Next
            Else
                res.AddResult(False)
            End If

        Catch ex As Exception
            res.AddResult(False)
        End Try
        Return res.IsRight
    End Function


    Protected Overrides Function Mark2() As Boolean
        Dim res As New clsResult
        Try
            Dim org As Workbook = Nothing
            Dim other As Workbook = Nothing
            ' Scans the whole collection without stopping early, because two different workbooks
            ' must be located.
            For Each wk As Workbook In _Excel.App.Workbooks
                If wk.Name = _ExamQuest.FileName Then
                    org = wk
                End If
                If wk.Name = _OtherFileName Then
                    other = wk
                End If
            Next

            If Not IsNothing(org) And Not IsNothing(other) Then
                ' Sheets("関西") throws when the sheet is absent, which the Catch turns into False,
                ' so this checks that the exercise workbook still has that sheet.
                res.AddResult(Not IsNothing(org.Sheets("関西")))
                ' The second workbook must hold exactly three sheets, named 関東, 関西 and 九州 in that
                ' order, before its 関西 sheet's labels in A4:A8 are checked.
                If (other.Sheets.Count = 3) Then
                    res.AddResult(CType(other.Sheets(1), Worksheet).Name = "関東")
                    res.AddResult(CType(other.Sheets(2), Worksheet).Name = "関西")
                    res.AddResult(CType(other.Sheets(3), Worksheet).Name = "九州")

                    Dim ws As Worksheet = other.Sheets("関西")
                    res.AddResult(CStr(ws.Range("A4").Value) = "大阪")
                    res.AddResult(CStr(ws.Range("A5").Value) = "京都")
                    res.AddResult(CStr(ws.Range("A6").Value) = "兵庫")
                    res.AddResult(CStr(ws.Range("A7").Value) = "和歌山")
                    res.AddResult(CStr(ws.Range("A8").Value) = "関西合計")
                Else
                    res.AddResult(False)
                End If

            Else
                res.AddResult(False)
            End If

        Catch ex As Exception
            res.AddResult(False)
        End Try
        Return res.IsRight
    End Function
End Class

Public Class Q1_06
    Inherits clsExcelQuest

    Public Sub New()

    End Sub

    Protected Overrides Function Mark1() As Boolean
        Dim res As New clsResult
        Try
            Dim ws As Worksheet = _Excel.App.ActiveWorkbook.Sheets("売上表")
            ' Each listed cell's displayed text must contain "201" and must not contain "210".
            Dim rg() As String = {"D27", "D31", "D41", "D55", "D81", "D105", "D111", "D125", "D167", "D171", "D181", "D195"}
            For i As Integer = 0 To rg.Length - 1
                res.AddResult((CStr(ws.Range(rg(i)).Text).IndexOf("210") < 0))
                res.AddResult((CStr(ws.Range(rg(i)).Text).IndexOf("201") >= 0))
            Next

            ' I210's formula and A213's displayed text must both contain "210".
            res.AddResult((CStr(ws.Range("I210").Formula).IndexOf("210") >= 0))
            res.AddResult((CStr(ws.Range("A213").Text).IndexOf("210") >= 0))

        Catch ex As Exception
            res.AddResult(False)
        End Try
        Return res.IsRight
    End Function

    Protected Overrides Function Mark2() As Boolean
        Dim res As New clsResult
        Try
            Dim ws As Worksheet = _Excel.App.ActiveWorkbook.Sheets("商品一覧")
            ' On 商品一覧, columns B and G must stay visible while C through F are hidden.
            res.AddResult(Not CBool(CType(ws.Columns("B"), Microsoft.Office.Interop.Excel.Range).Hidden))
            res.AddResult(CBool(CType(ws.Columns("C"), Microsoft.Office.Interop.Excel.Range).Hidden))
            res.AddResult(CBool(CType(ws.Columns("D"), Microsoft.Office.Interop.Excel.Range).Hidden))
            res.AddResult(CBool(CType(ws.Columns("E"), Microsoft.Office.Interop.Excel.Range).Hidden))
            res.AddResult(CBool(CType(ws.Columns("F"), Microsoft.Office.Interop.Excel.Range).Hidden))
            res.AddResult(Not CBool(CType(ws.Columns("G"), Microsoft.Office.Interop.Excel.Range).Hidden))

            ws = CType(_Excel.App.ActiveWorkbook.Sheets("対策"), Worksheet)
            Dim ans() As String = {"№", "B-201", "10%", "1,800", "4", _
                                   "F-007", "20%", "1,615", "8", _
                                   "F-110", "10%", "2,520", "12", _
                                   "S-107", "20%", "6,630", "16", _
                                   "D-210", "5%", "9,500", "20"}
            For i As Integer = 0 To ans.Length - 1
                ' Mod binds tighter than +, so the column is 9 + (i Mod 4) while the row steps by
                ' one: i=0 checks I2 for "№", i=5 checks J7 for "F-007", i=20 checks I22 for
                ' "9,500". Comparison uses Text, so the displayed format matters.
                res.AddResult(CStr(CType(ws.Cells(2 + i, 9 + i Mod 4), Microsoft.Office.Interop.Excel.Range).Text) = ans(i))
            Next
            ' Cells just outside the checked cells (above, below, left and right) must show
            ' nothing.
            res.AddResult(CStr(ws.Range("I1").Text) = "")
            res.AddResult(CStr(ws.Range("I23").Text) = "")
            res.AddResult(CStr(ws.Range("H2").Text) = "")
            res.AddResult(CStr(ws.Range("M22").Text) = "")


        Catch ex As Exception
            res.AddResult(False)
        End Try
        Return res.IsRight
    End Function
End Class

Public Class Q1_07
    Inherits clsExcelQuest

    Public Sub New()

    End Sub

    Protected Overrides Function Mark1() As Boolean
        Dim res As New clsResult
        Try
            Dim ws As Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)
            ' Visits rows 7, 12, 17, 22, 27 and 32.
            For i As Integer = 7 To 32 Step 5
                If ws.Range("G" & i).SparklineGroups.Count >= 1 Then
                    Dim sg As Microsoft.Office.Interop.Excel.SparklineGroup
                    sg = ws.Range("G" & i).SparklineGroups.Item(1)
                    ' The sparkline may use its own row C:F as source, or the single grouped
                    ' source spanning all six rows.
                    res.AddResult(sg.SourceData = "C" & i & ":F" & i Or sg.SourceData = "C7:F7,C12:F12,C17:F17,C22:F22,C27:F27,C32:F32")
                    res.AddResult(sg.Type = Microsoft.Office.Interop.Excel.XlSparkType.xlSparkColumn)
                    ' The cells directly above, below, left and right of each sparkline cell must
                    ' have none, so a sparkline placed in a larger range fails.
                    res.AddResult(ws.Range("G" & (i - 1)).SparklineGroups.Count = 0)
                    res.AddResult(ws.Range("G" & (i + 1)).SparklineGroups.Count = 0)
                    res.AddResult(ws.Range("F" & i).SparklineGroups.Count = 0)
                    res.AddResult(ws.Range("H" & i).SparklineGroups.Count = 0)
                Else
                    res.AddResult(False)
                End If
            Next

        Catch ex As Exception
            res.AddResult(False)
        End Try
        Return res.IsRight
    End Function

    Protected Overrides Function Mark2() As Boolean
        Dim res As New clsResult
        Try
            Dim ws As Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)
            For i As Integer = 7 To 32 Step 5
                ' Exactly one format condition is required on each row's C:F; the cast below
                ' throws if that condition is not a Databar, which is caught as a fail.
                If ws.Range("C" & i & ":F" & i).FormatConditions.Count = 1 Then
                    Dim fc As Microsoft.Office.Interop.Excel.FormatColor
                    Dim db As Microsoft.Office.Interop.Excel.Databar = CType(ws.Range("C" & i & ":F" & i).FormatConditions.Item(1), Microsoft.Office.Interop.Excel.Databar)
                    res.AddResult(db.ShowValue)
                    res.AddResult(db.BarFillType = Microsoft.Office.Interop.Excel.XlDataBarFillType.xlDataBarFillGradient)

                    fc = CType(db.BarColor, Microsoft.Office.Interop.Excel.FormatColor)
                    ' Colour index, colour value and tint are all compared, so the bar must use
                    ' that specific colour with no tint.
                    res.AddResult(fc.ColorIndex = CType(45, Microsoft.Office.Interop.Excel.XlColorIndex))
                    res.AddResult(CInt(fc.Color) = 2668287)
                    res.AddResult(CDbl(fc.TintAndShade) = 0)

                Else
                    res.AddResult(False)
                End If
                ' & binds looser than -, so for i=7 this reads C6:F6 and C8:F8. These neighbour
                ' checks run even when the row itself failed.
                res.AddResult(ws.Range("C" & i - 1 & ":F" & i - 1).FormatConditions.Count = 0)
                res.AddResult(ws.Range("C" & i + 1 & ":F" & i + 1).FormatConditions.Count = 0)
                res.AddResult(ws.Range("B" & i).FormatConditions.Count = 0)
                res.AddResult(ws.Range("G" & i).FormatConditions.Count = 0)

            Next

        Catch ex As Exception
            res.AddResult(False)
        End Try
        Return res.IsRight
    End Function
End Class

Public Class Q1_08
    Inherits clsExcelQuest

    Public Sub New()

    End Sub

    Protected Overrides Function Mark1() As Boolean
        Dim res As New clsResult
        Dim foundArtistic As Boolean
        Dim outFolder As String = ""
        Try
            Dim xml As New Xml.XmlDocument
            Dim nsmgr As Xml.XmlNamespaceManager
            nsmgr = New Xml.XmlNamespaceManager(xml.NameTable)
            ' Registers the namespace prefixes used in the XPath queries below; an unregistered
            ' prefix makes SelectNodes throw, which would be recorded as a fail.
            clsXml.AddNamespace(nsmgr)

            ' An empty path returns False at once; the Finally block still runs DeleteExcelXML,
            ' then with an empty path.
            outFolder = clsExcelQuest.WriteExcelXML(_Excel.App)
            If outFolder.Length <= 0 Then Return False
            ' A missing drawing part throws and is recorded as a fail, so the first two drawings
            ' must both exist.
            xml.LoadXml(My.Computer.FileSystem.ReadAllText(IO.Path.Combine(outFolder, "xl\drawings\drawing1.xml")))

            foundArtistic = False
            For Each n As Xml.XmlNode In xml.SelectNodes("//xdr:pic", nsmgr)
                ' Passes when any picture in the first drawing carries the artisticLightScreen
                ' image effect.
                Dim found As Xml.XmlNode = n.SelectSingleNode("./xdr:blipFill/a:blip/a:extLst/a:ext/a14:imgProps/a14:imgLayer/a14:imgEffect/a14:artisticLightScreen", nsmgr)
                If Not IsNothing(found) Then
                    foundArtistic = True
                    Exit For
                End If
            Next
            res.AddResult(foundArtistic)

            xml.LoadXml(My.Computer.FileSystem.ReadAllText(IO.Path.Combine(outFolder, "xl\drawings\drawing2.xml")))
            foundArtistic = False
            For Each n As Xml.XmlNode In xml.SelectNodes("//xdr:pic", nsmgr)
                ' Passes when any picture in the second drawing has a sharpenSoften effect whose
                ' amount attribute is exactly 50000.
                Dim found As Xml.XmlNode = n.SelectSingleNode("./xdr:blipFill/a:blip/a:extLst/a:ext/a14:imgProps/a14:imgLayer/a14:imgEffect/a14:sharpenSoften[@amount='50000']", nsmgr)
                If Not IsNothing(found) Then
                    foundArtistic = True
                    Exit For
                End If
            Next
            res.AddResult(foundArtistic)

        Catch ex As Exception
            res.AddResult(False)
        Finally
            ' Removes the written XML folder whether marking succeeded, failed or returned early.
            clsExcelQuest.DeleteExcelXML(outFolder)
        End Try
        Return res.IsRight
    End Function

    Protected Overrides Function Mark2() As Boolean
        Dim res As New clsResult
        Try
            Dim ws As Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)
            ' The AutoFilter must be actively filtering, with its range starting at A3 and
            ' spanning four columns.
            res.AddResult(ws.AutoFilter.FilterMode)
            res.AddResult(ws.AutoFilter.Range.Column = 1)
            res.AddResult(ws.AutoFilter.Range.Row = 3)
            res.AddResult(ws.AutoFilter.Range.Columns.Count = 4)

            'フィルター１
            res.AddResult(ws.AutoFilter.Filters.Item(2).Count = 1)
            ' Criteria are compared as text, so column 2 must read exactly "<=30".
            res.AddResult(CStr(ws.AutoFilter.Filters.Item(2).Criteria1) = "<=30")
            res.AddResult(ws.AutoFilter.Filters.Item(2).On)
            res.AddResult(ws.AutoFilter.Filters.Item(2).Operator = CType(0, Microsoft.Office.Interop.Excel.XlAutoFilterOperator))

            'フィルター２
            res.AddResult(ws.AutoFilter.Filters.Item(4).Count = 1)
            res.AddResult(CStr(ws.AutoFilter.Filters.Item(4).Criteria1) = ">250")
            res.AddResult(ws.AutoFilter.Filters.Item(4).On)
            res.AddResult(ws.AutoFilter.Filters.Item(4).Operator = CType(0, Microsoft.Office.Interop.Excel.XlAutoFilterOperator))

            'フィルター無し
            res.AddResult(Not ws.AutoFilter.Filters(1).On)
            res.AddResult(Not ws.AutoFilter.Filters(3).On)

        Catch ex As Exception
            res.AddResult(False)
        End Try
        Return res.IsRight
    End Function
End Class
