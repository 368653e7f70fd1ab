''' <summary>
''' Grades three steps of an Excel exercise on the open workbook. Each Mark method builds a
''' clsResult from cell, formula and sheet-visibility checks and returns its IsRight. Mark1 compares
''' a fixed 14-row table against columns A and B of both the "年間" and "1～3月号" sheets, then checks
''' cell pairs between those two sheets with CompRange. Mark2 checks that column G of "年間" links to
''' column J of "10～12月号", and Mark3 checks which sheets are shown or hidden. Any exception inside a
''' method adds False instead of propagating.
''' </summary>
Public Class Q5_21
    Inherits clsExcelQuest

    Protected Overrides Function Mark1() As Boolean
        Dim ClsResult As New clsResult
        Try
            Dim WsTotal As Microsoft.Office.Interop.Excel._Worksheet = _Excel.App.ActiveWorkbook.Sheets("年間")
            Dim Ws1 As Microsoft.Office.Interop.Excel._Worksheet = _Excel.App.ActiveWorkbook.Sheets("1～3月号")

            ' Row i of this table is expected at sheet row 4 + i, column 1 + j, so entry (0,1) is
            ' checked against cell B4 and the last entry lands on row 17.
            Dim Table(,) As String = {{"1", "満腹・食べ歩き"}, {"2", "パリの料理人"}, {"3", "Fashion Travel"}, {"4", "フィッシング&アウトドア"}, {"5", "家さがし　House Report"}, {"6", "コーディネイト・プロ"}, {"7", "競馬情報　Horse Review"}, {"8", "簡単クッキング・エプロン"}, {"9", "少女コミック　るんるん"}, {"10", "インテリア読本"}, {"11", "クロスパズル XYZ"}, {"12", "Mode Floral"}, {"13", "少年コミック　ジャガード"}, {"14", "La・ラ・La・ラ"}}

            For i As Integer = 0 To Table.GetLength(0) - 1 Step 1
                For j As Integer = 0 To Table.GetLength(1) - 1 Step 1
                    ClsResult.AddResult(CStr(WsTotal.Cells(4 + i, 1 + j).Text) = Table(i, j))
                    ClsResult.AddResult(CStr(Ws1.Cells(4 + i, 1 + j).Text) = Table(i, j))
                Next
            Next
            ' Each row from 4 to 17 adds the negated CompRange result for column C of the two
            ' sheets.
            For Y As Integer = 4 To 17
                ClsResult.AddResult(Not CompRange(Ws1.Cells(Y, 3), WsTotal.Cells(Y, 3), CompRangeStatuses.All))
            Next
            ' Only the even rows 4, 6 and so on up to 16 are compared here, in columns A and B.
            For Y As Integer = 4 To 17 Step 2
                For X As Integer = 1 To 2
                    ClsResult.AddResult(Not CompRange(Ws1.Cells(Y, X), WsTotal.Cells(Y, X), CompRangeStatuses.All))
                Next
            Next
        Catch ex As Exception
            ClsResult.AddResult(False)
        End Try

        Return ClsResult.IsRight
    End Function

    Protected Overrides Function Mark2() As Boolean
        Dim ClsResult As New clsResult
        Try
            Dim Ws As Microsoft.Office.Interop.Excel._Worksheet = _Excel.App.ActiveWorkbook.Sheets("年間")
            For Y As Integer = 4 To 17
                ' Each row links to the same row number, so G4 must read exactly "='10～12月号'!J4".
                ' The comparison is on the formula string, so an absolute or differently written
                ' reference fails.
                ClsResult.AddResult(CStr(Ws.Range("G" & Y).Formula) = "='10～12月号'!J" & Y)
            Next
            ClsResult.AddResult(CStr(Ws.Range("G3").Formula) = "10～12月号")
            ClsResult.AddResult(CStr(Ws.Range("G18").Formula) = "")
            ' F4 and H4 must not start with the same sheet reference, so a link placed one column
            ' off fails the step.
            ClsResult.AddResult(Not BeginWith(CStr(Ws.Range("F4").Formula), "='10～12月号'!"))
            ClsResult.AddResult(Not BeginWith(CStr(Ws.Range("H4").Formula), "='10～12月号'!"))
        Catch ex As Exception
            ClsResult.AddResult(False)
        End Try

        Return ClsResult.IsRight
    End Function

    Protected Overrides Function Mark3() As Boolean
        Dim ClsResult As New clsResult
        Try
            ' The Visible value of "年間" is converted and compared here, while the four quarterly
            ' sheets below must each be exactly xlSheetHidden.
            ClsResult.AddResult(CInt(_Excel.App.ActiveWorkbook.Sheets("年間").Visible) = True)
            ' A very hidden sheet fails these checks.
            ClsResult.AddResult(_Excel.App.ActiveWorkbook.Sheets("1～3月号").Visible = Microsoft.Office.Interop.Excel.XlSheetVisibility.xlSheetHidden)
            ClsResult.AddResult(_Excel.App.ActiveWorkbook.Sheets("4～6月号").Visible = Microsoft.Office.Interop.Excel.XlSheetVisibility.xlSheetHidden)
            ClsResult.AddResult(_Excel.App.ActiveWorkbook.Sheets("7～9月号").Visible = Microsoft.Office.Interop.Excel.XlSheetVisibility.xlSheetHidden)
            ClsResult.AddResult(_Excel.App.ActiveWorkbook.Sheets("10～12月号").Visible = Microsoft.Office.Interop.Excel.XlSheetVisibility.xlSheetHidden)
        Catch ex As Exception
            ClsResult.AddResult(False)
        End Try

        Return ClsResult.IsRight
    End Function
End Class
