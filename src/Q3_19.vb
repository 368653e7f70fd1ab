' Grades currency formatting and a conversion formula on the first sheet of the active workbook.
' Mark1 applies a shared format test to the target columns and requires it to fail on adjacent
' cells; Mark2 checks the F4:F13 formulas and the cells around them.
Imports Microsoft.Office.Interop

Public Class Q3_19
    Inherits clsExcelQuest

    Private Function _IsCorrectNumberFormat(ByVal range As Excel.Range) As Boolean
        Dim ret As New clsResult
        ' The format is split into sections at semicolons, and one or two sections are accepted;
        ' each must contain a dollar pattern without decimals. For example "$#,##0;-$#,##0"
        ' passes, "$#,##0.00" fails the second check, and a three-section format fails outright.
        Dim numfmts() As String = CStr(range.NumberFormat).Split(";"c)
        If numfmts.Length >= 1 And numfmts.Length <= 2 Then
            For Each numfmt As String In numfmts
                ret.AddResult(numfmt.IndexOf("[$$-409]#,##0") >= 0 Or numfmt.IndexOf("$#,##0") >= 0)
                ret.AddResult(Not numfmt.IndexOf("#,##0.") >= 0)
            Next
        Else
            ret.AddResult(False)
        End If
        Return ret.IsRight
    End Function

    Protected Overrides Function Mark1() As Boolean
        Dim ret As New clsResult
        Try
            Dim sh As Excel._Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)
            ret.AddResult(_IsCorrectNumberFormat(sh.Range("C4:C13")))
            ret.AddResult(_IsCorrectNumberFormat(sh.Range("E4:E13")))
            ret.AddResult(Not _IsCorrectNumberFormat(sh.Range("E3")))
            ret.AddResult(Not _IsCorrectNumberFormat(sh.Range("E14")))
            ret.AddResult(Not _IsCorrectNumberFormat(sh.Range("D4")))
            ret.AddResult(Not _IsCorrectNumberFormat(sh.Range("F13")))

        Catch ex As Exception
            ret.AddResult(False)
        End Try
        Return ret.IsRight
    End Function

    Protected Overrides Function Mark2() As Boolean
        Dim ret As New clsResult
        Try
            Dim sh As Excel._Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)

            For i = 4 To 13
                Dim vl As String = CStr(sh.Range(GetRangeString(6, i)).Formula)
                ' Accepted formulas multiply column E of the same row by F1 with at least F1's row
                ' fixed, so i=5 allows "=E5*$F$1". The table's structured reference for the
                ' current row is also accepted.
                ret.AddResult(vl = "=E" & i & "*$F$1" Or vl = "=$E" & i & "*$F$1" Or vl = "=$E" & i & "*F$1" Or vl = "=E" & i & "*F$1" Or _
                              vl = "=テーブル1[[#この行],[優待価格（ドル）]]*$F$1" Or vl = "=テーブル1[[#この行],[優待価格（ドル）]]*F$1")
            Next
            ret.AddResult(CStr(sh.Range("F3").Formula) = "優待価格（円）")
            ret.AddResult(CStr(sh.Range("F14").Formula) = "")

            ret.AddResult(CStr(sh.Range("E4").Formula) = "=C4*(1-D4)")
            ret.AddResult(CStr(sh.Range("G4").Formula) = "")

        Catch ex As Exception
            ret.AddResult(False)
        End Try

        Return ret.IsRight
    End Function
End Class
