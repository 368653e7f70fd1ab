Imports Microsoft.Office.Interop

''' <summary>
''' Marks two answers in an Excel exercise by reading the first sheet of the active workbook through
''' the interop application held in _Excel.
''' </summary>
Public Class Q4_03
    Inherits clsExcelQuest

    Protected Overrides Function Mark1() As Boolean
        Dim myResult As New clsResult
        Try
            ' Sheets(1) picks the first sheet by position rather than by name, so reordering the
            ' sheets changes which one is marked.
            Dim myWorksheet As Excel.Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)
            ' The relative and the fully absolute references are both accepted. Mixed forms such
            ' as $H5:$H34, or any other formula with the same result, fail.
            myResult.AddResult(myWorksheet.Range("I2").Formula = "=AVERAGE(H5:H34)" Or myWorksheet.Range("I2").Formula = "=AVERAGE($H$5:$H$34)")
        Catch ex As Exception
            myResult.AddResult(False)
        End Try
        Return myResult.IsRight
    End Function

    Protected Overrides Function Mark2() As Boolean
        Dim myResult As New clsResult
        Try
            Dim myWorksheet As Excel.Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)
            myResult.AddResult(Not myWorksheet.Columns("A").Hidden)
            myResult.AddResult(Not myWorksheet.Columns("B").Hidden)
            myResult.AddResult(Not myWorksheet.Columns("C").Hidden)
            myResult.AddResult(myWorksheet.Columns("D").Hidden)
            myResult.AddResult(myWorksheet.Columns("E").Hidden)
            myResult.AddResult(myWorksheet.Columns("F").Hidden)
            myResult.AddResult(myWorksheet.Columns("G").Hidden)
            myResult.AddResult(Not myWorksheet.Columns("H").Hidden)
            myResult.AddResult(Not myWorksheet.Columns("I").Hidden)
        Catch ex As Exception
            ' Any exception, for example when no workbook is active, adds a false result instead
            ' of leaving the method.
            myResult.AddResult(False)
        End Try
        Return myResult.IsRight
    End Function
End Class
