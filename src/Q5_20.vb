' Grades formulas on two sheets: Mark1 checks a column total and share on 前期, and Mark2 checks a
' cross-sheet sum on 年間. Each check compares the Formula text of a cell exactly, and neighbouring
' cells must be empty, so formulas copied too far fail. Exceptions are recorded as failures.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop

Public Class Q5_20
    Inherits clsExcelQuest


    Protected Overrides Function Mark1() As Boolean
        Dim result As New clsResult
        Try
            Dim sheet1 As Excel._Worksheet = _Excel.App.ActiveWorkbook.Sheets("前期")
            '●セルE11には、「=E10/$H$10」という数式が設定されている
            '●セルE10には、「=SUM(E5:E9)」という数式が設定されている
            '●セルE12は空である
            '●セルD11とF11には、何も設定されていない
            result.AddResult(sheet1.Range("E11").Formula = "=E10/$H$10" Or sheet1.Range("E11").Formula = "=E10/$H10" Or sheet1.Range("E11").Formula = "=E$10/$H$10" Or sheet1.Range("E11").Formula = "=E$10/$H10")
            result.AddResult(sheet1.Range("E10").Formula = "=SUM(E5:E9)")
            result.AddResult(sheet1.Range("E12").Formula = "")
            result.AddResult(sheet1.Range("D11").Formula = "")
            result.AddResult(sheet1.Range("F11").Formula = "")

        Catch ex As Exception
            result.AddResult(False)
        End Try

        Return result.IsRight

    End Function

    Protected Overrides Function Mark2() As Boolean
        Dim result As New clsResult
        Try
            Dim sheet1 As Excel._Worksheet = _Excel.App.ActiveWorkbook.Sheets("年間")

            '●セルC5には、
            '「=SUM(前期:後期!C5)」
            '「=SUM(前期!C5,後期!C5)」もしくは 
            '「=SUM(後期!C5,前期!C5)」
            '「前期!C5+後期!C5」もしくは 
            '「後期!C5+前期!C5」という数式が設定されている
            result.AddResult(sheet1.Range("C5").Formula = "=SUM(前期:後期!C5)" Or sheet1.Range("C5").Formula = "=SUM(前期!C5,後期!C5)" Or sheet1.Range("C5").Formula = "=SUM(後期!C5,前期!C5)" Or sheet1.Range("C5").Formula = "=前期!C5+後期!C5" Or sheet1.Range("C5").Formula = "=後期!C5+前期!C5")
            '●セルC4には、文字「山田」が入力されている
            result.AddResult(sheet1.Range("C4").Formula = "山田")
            '●セルC6は空である
            result.AddResult(sheet1.Range("C6").Formula = "")
            '●セルB5には「テント」が入力されている
            result.AddResult(sheet1.Range("B5").Formula = "テント")
            '●セルD5は空である
            result.AddResult(sheet1.Range("D5").Formula = "")

        Catch ex As Exception
            result.AddResult(False)
        End Try

        Return result.IsRight

    End Function

End Class
