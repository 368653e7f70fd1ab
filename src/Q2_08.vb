' Grades formatting on the ワイン sheet. Mark1 checks that rows 10 to 22 are not hidden. Mark2 checks
' for a bold, centered header in A1:E1 and for one of two accepted number formats on C2:C27. It
' also checks that the cells just outside both ranges are left without that formatting. Checks are
' gathered in a clsResult, and an exception records False.
Imports Microsoft.Office.Interop.Excel

Public Class Q2_08
    Inherits clsExcelQuest

    Protected Overrides Function Mark1() As Boolean
        Dim myResult As New clsResult

        Try
            Dim sheetValue As _Worksheet = _Excel.App.ActiveWorkbook.Sheets("ワイン")
            For i = 10 To 22
                myResult.AddResult(CBool(DirectCast(sheetValue.Rows(i), Range).Hidden) = False)
            Next


        Catch ex As Exception
            myResult.AddResult(False)
        End Try
        Return myResult.IsRight
    End Function

    Protected Overrides Function Mark2() As Boolean
        Dim myResult As New clsResult

        Try

            ' Either format is accepted for C2:C27, and the bordering cells must match neither.
            Dim dataFormats = {"#,##0;[赤]-#,##0", "#,##0_ "}

            Dim sheetValue As _Worksheet = _Excel.App.ActiveWorkbook.Sheets("ワイン")
            myResult.AddResult(sheetValue.Range("A1:E1").Font.Bold)
            myResult.AddResult(CInt(sheetValue.Range("A1:E1").HorizontalAlignment) = XlHAlign.xlHAlignCenter)
            ' A2 and F1 sit just below and to the right of the header, so bold or centering spread
            ' past A1:E1 fails.
            myResult.AddResult(Not CBool(sheetValue.Range("A2").Font.Bold))
            myResult.AddResult(Not CBool(sheetValue.Range("F1").Font.Bold))
            myResult.AddResult(Not CInt(sheetValue.Range("A2").HorizontalAlignment) = XlHAlign.xlHAlignCenter)
            myResult.AddResult(Not CInt(sheetValue.Range("F1").HorizontalAlignment) = XlHAlign.xlHAlignCenter)

            Dim isMatch = False

            For Each formatText In dataFormats
                Dim matchResult As New clsResult
                ' Excel reports a single NumberFormat for a range only when all its cells share
                ' one, so a match here covers every cell of C2:C27.
                matchResult.AddResult(CStr(sheetValue.Range("C2:C27").NumberFormat) = formatText)
                If matchResult.IsRight Then
                    isMatch = True
                    Exit For
                End If
            Next
            myResult.AddResult(isMatch)

            For Each formatText In dataFormats
                ' B2, D27, C1 and C28 border the data column, and each is tested against both
                ' formats, making eight checks in all.
                myResult.AddResult(Not (CStr(sheetValue.Range("B2").NumberFormat) = formatText))
                myResult.AddResult(Not (CStr(sheetValue.Range("D27").NumberFormat) = formatText))
                myResult.AddResult(Not (CStr(sheetValue.Range("C1").NumberFormat) = formatText))
                myResult.AddResult(Not (CStr(sheetValue.Range("C28").NumberFormat) = formatText))
            Next

        Catch ex As Exception
            myResult.AddResult(False)
        End Try
        Return myResult.IsRight
    End Function

End Class
