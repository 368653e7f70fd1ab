''' <summary>
''' Grades one step on the first sheet. The header cells B3 through J3 must show 1 to 5 in steps of
''' 0.5, with a fixed fill colour and a white bold font, and nearby cells must hold the expected
''' text. All checks go into one clsResult whose IsRight is returned, and any exception adds False.
''' </summary>
Public Class Q5_25
    Inherits clsExcelQuest

    Protected Overrides Function Mark1() As Boolean
        Dim ClsResult As New clsResult
        Try
            Dim Ws As Microsoft.Office.Interop.Excel._Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)
            Dim Strs() As String = {"1", "1.5", "2", "2.5", "3", "3.5", "4", "4.5", "5"}
            For X As Integer = 0 To Strs.Length - 1 Step 1
                ' Index X maps to column 2 + X, so "1" is expected in B3 and "5" in J3.
                Dim Range As Microsoft.Office.Interop.Excel.Range = Ws.Cells(3, 2 + X)
                ClsResult.AddResult(CStr(Range.Text) = Strs(X))
                ClsResult.AddResult(CInt(Range.Interior.Color) = 13020235)
                ClsResult.AddResult(CInt(Range.Font.Color) = Microsoft.Office.Interop.Excel.XlRgbColor.rgbWhite)
                ClsResult.AddResult(CBool(Range.Font.Bold))
            Next

            ' B2 and K3 must be empty, so a header row placed one row higher or extended one
            ' column further fails.
            ClsResult.AddResult(CStr(Ws.Range("B2").Text) = "")
            ClsResult.AddResult(CStr(Ws.Range("B4").Text) = "¥1,800")
            ClsResult.AddResult(CStr(Ws.Range("A3").Text) = "所要時間（時間）")
            ClsResult.AddResult(CStr(Ws.Range("K3").Text) = "")
        Catch ex As Exception
            ClsResult.AddResult(False)
        End Try

        Return ClsResult.IsRight
    End Function
End Class
