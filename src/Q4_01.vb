' Checks that the user's selection on the first worksheet is exactly a fixed set of eight cell
' areas, in any order.
Imports Microsoft.Office.Interop

Public Class Q4_01
    Inherits clsExcelQuest

    Protected Overrides Function Mark1() As Boolean
        Dim myResult As New clsResult
        Dim myList As List(Of String)
        Dim myWorksheet As Excel.Worksheet
        Dim myActiveWorksheet As Excel.Worksheet
        Dim myValue As String
        Try
            myWorksheet = _Excel.App.ActiveWorkbook.Sheets(1)
            myActiveWorksheet = _Excel.App.ActiveWorkbook.ActiveSheet
            ' Selection belongs to the active sheet, so the first sheet is activated for the read,
            ' and the sheet that was active before is reactivated in Finally.
            If Not myWorksheet.Equals(myActiveWorksheet) Then
                myWorksheet.Activate()
            End If
            myList = New List(Of String)
            myList.AddRange({"$D$14:$E$14", "$G$14:$H$14", "$F$15", "$E$16", "$H$16", "$G$21", "$F$31", "$D$32"})
            ' Each comma-separated area must still be in the list, and matched entries are
            ' removed. A repeated or extra area therefore fails at once, and any entry left over
            ' fails the final count. For example, selecting only "$D$14:$E$14,$F$15" removes two
            ' entries and leaves six.
            For Each myValue In CType(_Excel.App.Selection, Excel.Range).Address.Split(","c)
                If myList.Contains(myValue) Then
                    myList.Remove(myValue)
                Else
                    myResult.AddResult(False)
                    Exit For
                End If
            Next
            myResult.AddResult(myList.Count = 0)
        Catch ex As Exception
            myResult.AddResult(False)
        Finally
            If myActiveWorksheet IsNot Nothing AndAlso Not myWorksheet.Equals(myActiveWorksheet) Then
                myActiveWorksheet.Activate()
            End If
        End Try
        Return myResult.IsRight
    End Function
End Class
