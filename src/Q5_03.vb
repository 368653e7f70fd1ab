' Marks a mixed-reference formula task and a gridline colour task. AfterOpen records the
' application's standard font size and forces it to 11, and BeforeClose puts the recorded size
' back, so the forced setting holds only for the session. Mark1 checks the exact formula in C7 and
' that its four neighbours hold no formula. Mark2 visits each sheet to read its window gridline
' settings, then returns to the sheet that was active.
Imports Excel = Microsoft.Office.Interop.Excel

Public Class Q5_03
    Inherits clsExcelQuest

    ''' <summary>
    ''' Only meaningful after AfterOpen has run; BeforeClose writes it back without any check.
    ''' </summary>
    Private _TmpStandardFontSize As Double

    Public Overrides Sub AfterOpen()
        _TmpStandardFontSize = _Excel.App.StandardFontSize
        _Excel.App.StandardFontSize = 11
        MyBase.AfterOpen()
    End Sub

    Public Overrides Sub BeforeClose()
        _Excel.App.StandardFontSize = _TmpStandardFontSize
        MyBase.BeforeClose()
    End Sub

    Protected Overrides Function Mark1() As Boolean
        Dim Result As New clsResult
        Try
            Dim w As Excel._Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)
            ' Exact text match: B3 fully absolute, C6 row-locked, B7 column-locked.
            Result.AddResult(CStr(w.Range("C7").Formula) = "=$B$3+C$6+$B7")
            Result.AddResult(Not clsOfficeQuest.BeginWith(w.Range("C6").Formula, "="))
            Result.AddResult(Not clsOfficeQuest.BeginWith(w.Range("C8").Formula, "="))
            Result.AddResult(Not clsOfficeQuest.BeginWith(w.Range("B7").Formula, "="))
            Result.AddResult(Not clsOfficeQuest.BeginWith(w.Range("D7").Formula, "="))
        Catch ex As Exception
            Result.AddResult(False)
        End Try
        Return Result.IsRight
    End Function

    Protected Overrides Function Mark2() As Boolean
        Dim Result As New clsResult
        Try
            ' Remembered so that the sheet the user left active is restored after the loop
            ' switches sheets.
            Dim ActiveWorksheetIndex As Integer = CType(_Excel.App.ActiveWorkbook.ActiveSheet, Excel.Worksheet).Index
            For i As Integer = 1 To _Excel.App.ActiveWorkbook.Sheets.Count
                ' Gridline display and colour are read from ActiveWindow, so each sheet must be
                ' activated before its settings can be read.
                CType(_Excel.App.ActiveWorkbook.Sheets(i), Excel._Worksheet).Activate()
                If i = 1 Then
                    Result.AddResult(_Excel.App.ActiveWindow.DisplayGridlines)
                    Result.AddResult(_Excel.App.ActiveWindow.GridlineColor = &H800000)
                Else
                    ' The other sheets only need a different colour; whether they show gridlines
                    ' is not checked.
                    Result.AddResult(Not _Excel.App.ActiveWindow.GridlineColor = &H800000)
                End If
            Next
            CType(_Excel.App.ActiveWorkbook.Sheets(ActiveWorksheetIndex), Excel._Worksheet).Activate()
        Catch ex As Exception
            Result.AddResult(False)
        End Try
        Return Result.IsRight
    End Function
End Class
