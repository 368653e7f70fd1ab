' Grades a defined-name exercise: one part checks the totalling formula and its surrounding cells
' on the first sheet, the other checks the workbook's names. Each part returns clsResult.IsRight,
' with any exception recorded as False.
Imports Microsoft.Office.Interop.Excel

''' <summary>
''' 5_12 名前の定義
''' </summary>
Public Class Q5_12
    Inherits clsExcelQuest

    Protected Overrides Function Mark1() As Boolean
        Dim objResult As New clsResult

        Try
            ' シートを参照する
            Dim sheet As _Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)


            ' Six texts pass: SUMIF or SUMIFS over rows 5 to 16, with the criterion given as a
            ' literal or as cell B8 or B14. The cells around H21 must stay empty, and G21 must
            ' keep its label.
            objResult.AddResult(sheet.Range("H21").Formula = "=SUMIF(B5:B16,""家具"",H5:H16)" _
                                Or sheet.Range("H21").Formula = "=SUMIF(B5:B16,B8,H5:H16)" _
                                Or sheet.Range("H21").Formula = "=SUMIF(B5:B16,B14,H5:H16)" _
                                Or sheet.Range("H21").Formula = "=SUMIFS(H5:H16,B5:B16,B8)" _
                                Or sheet.Range("H21").Formula = "=SUMIFS(H5:H16,B5:B16,B14)" _
                                Or sheet.Range("H21").Formula = "=SUMIFS(H5:H16,B5:B16,""家具"")")
            objResult.AddResult(sheet.Range("H20").Formula = "")
            objResult.AddResult(sheet.Range("H22").Formula = "")
            objResult.AddResult(sheet.Range("G21").Formula = "家具合計")
            objResult.AddResult(sheet.Range("I21").Formula = "")

        Catch ex As Exception
            objResult.AddResult(False)
        End Try

        Return objResult.IsRight

    End Function

    Protected Overrides Function Mark2() As Boolean
        Dim objResult As New clsResult


        Try
            ' One or two names are allowed, and 営業リスト must refer to Sheet1!$A$22:$B$26. A second
            ' name passes only if it is _xlfn.SUMIFS with the function macro type, because
            ' Names.Item throws for any other name and the Catch records False.
            If _Excel.App.ActiveWorkbook.Names.Count >= 1 And _Excel.App.ActiveWorkbook.Names.Count <= 2 Then
                objResult.AddResult(_Excel.App.ActiveWorkbook.Names.Item("営業リスト").Value = "=Sheet1!$A$22:$B$26")
                If _Excel.App.ActiveWorkbook.Names.Count = 2 Then
                    objResult.AddResult(_Excel.App.ActiveWorkbook.Names.Item("_xlfn.SUMIFS").MacroType = Microsoft.Office.Interop.Excel.XlXLMMacroType.xlFunction)
                End If
            Else
                objResult.AddResult(False)
            End If

        Catch ex As Exception
            objResult.AddResult(False)
        End Try

        Return objResult.IsRight

    End Function

End Class
