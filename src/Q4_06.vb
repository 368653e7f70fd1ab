' Grades work across two named worksheets and the document's settings before sharing. Mark1
' compares column contents between the two sheets and checks the displayed quantities on the
' second one. Mark2 runs two document inspectors and checks the Author property.
Imports Microsoft.Office.Interop

Public Class Q4_06
    Inherits clsExcelQuest

    Protected Overrides Function Mark1() As Boolean
        Dim myResult As New clsResult
        Try
            Dim myEastWorkSheet As Excel.Worksheet = _Excel.App.ActiveWorkbook.Sheets("東日本")
            Dim myWestWorkSheet As Excel.Worksheet = _Excel.App.ActiveWorkbook.Sheets("西日本")
            Dim myEastColumn As String = "G"
            Dim myWestColumn As String = "H"
            ' The column letters depend on whether column D of the second sheet is hidden. If it
            ' is visible, F and G are used; otherwise the defaults G and H apply.
            If Not CType(myWestWorkSheet.Columns("D"), Excel.Range).Hidden Then
                myEastColumn = "F"
                myWestColumn = "G"
            End If
            For index As Integer = 4 To 34
                ' For rows 4 to 34, the formulas under the second letter must be equal and
                ' non-empty, while CompRange with all statuses must still report the two ranges as
                ' different.
                myResult.AddResult(myEastWorkSheet.Range(myWestColumn & index).Formula = myWestWorkSheet.Range(myWestColumn & index).Formula)
                myResult.AddResult(myWestWorkSheet.Range(myWestColumn & index).Formula <> "")
                myResult.AddResult(Not CompRange(myEastWorkSheet.Range(myWestColumn & index), myWestWorkSheet.Range(myWestColumn & index), CompRangeStatuses.All))
            Next

            Dim myWestProduction() As String = {"数量", "50", "40", "28", "42", "21", "60", "26", "20", "20", "20", "35", "40", "50", "80", "42", "15", "30", "30", "75", "45", "35", "20", "80", "55", "30", "40", "30", "50", "35", "60", "1,204"}
            ' Index 0 maps to row 3, so the 32 expected texts run from the heading in row 3 to the
            ' total in row 34. Text is the displayed string, so number formatting such as the
            ' thousands separator must match as well.
            For index As Integer = 0 To myWestProduction.GetLength(0) - 1
                myResult.AddResult(myWestWorkSheet.Range(myEastColumn & (index + 3)).Text = myWestProduction(index))
            Next
        Catch ex As Exception
            myResult.AddResult(False)
        End Try
        Return myResult.IsRight
    End Function

    Protected Overrides Function Mark2() As Boolean
        Dim myResult As New clsResult
        Try
            Dim myWorkbook As Excel.Workbook = _Excel.App.ActiveWorkbook
            Dim myStatus(5) As Microsoft.Office.Core.MsoDocInspectorStatus
            Dim myValue(5) As String
            ' Only inspectors 2 and 3 are run, and each must report the document as OK.
            myWorkbook.DocumentInspectors(2).Inspect(myStatus(2), myValue(2))
            myWorkbook.DocumentInspectors(3).Inspect(myStatus(3), myValue(3))
            myResult.AddResult(myStatus(2) = Microsoft.Office.Core.MsoDocInspectorStatus.msoDocInspectorStatusDocOk)
            myResult.AddResult(myStatus(3) = Microsoft.Office.Core.MsoDocInspectorStatus.msoDocInspectorStatusDocOk)
            myResult.AddResult(GetDocumentPropertyValue(myWorkbook.BuiltinDocumentProperties, "Author") = "サンプル出版")
        Catch ex As Exception
            myResult.AddResult(False)
        End Try
        Return myResult.IsRight
    End Function
End Class
