' Grades two steps. Mark1 reads the first sparkline group on J4:J17 of the first sheet and
' compares its series colour and negative-point colour to fixed values. Mark2 checks a registry
' value, then the existence and size of a PDF in the study folder. AfterClose calls
' _Excel.CloseOffice before the base AfterClose.
Imports Microsoft.Office.Interop
Public Class Q5_24
    Inherits clsExcelQuest

    Public Overrides Sub AfterClose()
        _Excel.CloseOffice()
        MyBase.AfterClose()
    End Sub

    Protected Overrides Function Mark1() As Boolean
        Dim ClsResult As New clsResult()
        Try
            Dim Ws As Excel._Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)

            ' Without a sparkline group the step is marked False rather than indexing a group that
            ' is not there.
            If (Ws.Range("J4:J17").SparklineGroups.Count >= 1) Then
                Dim Groups As Excel.SparklineGroup = Ws.Range("J4:J17").SparklineGroups(1)
                ClsResult.AddResult(CInt(Groups.SeriesColor.Color) = 6438948)
                ClsResult.AddResult(CInt(Groups.Points.Negative.Color.Color) = 13020235)
            Else
                ClsResult.AddResult(False)
            End If

        Catch ex As Exception
            ClsResult.AddResult(False)
        End Try

        Return ClsResult.IsRight
    End Function

    Protected Overrides Function Mark2() As Boolean
        Dim ClsResult As New clsResult()
        Try
            Dim Val As Object = clsCommon.GetRegValue("Software\Microsoft\Office\14.0\Common\FixedFormat", "ViewFixedFormat")
            ' A missing registry value is treated as 1, which fails the next check because it
            ' requires 0.
            If IsNothing(Val) Then
                Val = 1
            End If
            ClsResult.AddResult(CInt(Val) = 0)

            Dim Fi As IO.FileInfo = My.Computer.FileSystem.GetFileInfo(IO.Path.Combine(StudyCurrentFolderPath, "前年同期比.pdf"))
            ClsResult.AddResult(Fi.Exists)
            ' The size is checked only when the registry check and the file check have both
            ' passed; otherwise the result is already wrong.
            If (ClsResult.IsRight) Then
                Dim Sz = Fi.Length
                If (Not clsMosBase.IsWinXP()) Then
                    ' The bounds depend on IsWinXP: 54000 to 61000 bytes inclusive when it returns
                    ' False, and 49000 to 55000 exclusive when it returns True. So a 55000-byte
                    ' file passes only in the first case.
                    ClsResult.AddResult(Sz >= 54000 And Sz <= 61000)
                Else
                    ClsResult.AddResult(Sz > 49000 And Sz < 55000)
                End If
            End If

        Catch ex As Exception
            ClsResult.AddResult(False)
        End Try

        Return ClsResult.IsRight
    End Function
End Class
