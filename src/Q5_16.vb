' Checks that the first sparkline group covering J4:J17 on the first sheet draws from C4:H17 and
' uses the stacked-100 column type.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop


Public Class Q5_16
    Inherits clsExcelQuest


    Protected Overrides Function Mark1() As Boolean
        Dim result As New clsResult
        Try
            Dim sheet1 As Excel._Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)
            ' Indexing SparklineGroups(1) with no group present would throw, so an empty
            ' collection is scored as a failure directly.
            If sheet1.Range("J4:J17").SparklineGroups.Count >= 1 Then
                Dim sparkline1 As Excel.SparklineGroup = sheet1.Range("J4:J17").SparklineGroups(1)
                result.AddResult(sparkline1.SourceData = "C4:H17")
                result.AddResult(sparkline1.Type = Excel.XlSparkType.xlSparkColumnStacked100)
            Else
                result.AddResult(False)
            End If
        Catch ex As Exception
            result.AddResult(False)
        End Try

        Return result.IsRight


    End Function

End Class
