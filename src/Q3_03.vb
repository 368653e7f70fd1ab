' Grades a data bar on sheet 平成22年 and an XPS export. Mark1 accepts only a single gradient data
' bar covering F4:F15 with set colour values, and it rejects conditional formats on neighbouring
' cells. Mark2 requires a registry setting of 0 and 観測記録.xps in the study folder, with a size
' inside an accepted band. AfterClose shuts Office down before the base cleanup runs.
Imports Microsoft.Office
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices.Marshal
Imports System.Reflection.Missing
Imports System.Drawing.Color

Public Class Q3_03
Inherits clsExcelQuest


    Public Overrides Sub AfterClose()
        'XPS保存確認が出ないように、強制的にOfficeを閉じる
        _Excel.CloseOffice()
        MyBase.AfterClose()
    End Sub

    Protected Overrides Function Mark1() As Boolean
        Dim r As New clsResult
        Try

            With DirectCast(_Excel.App.ActiveWorkbook.Sheets("平成22年"), _Worksheet)
                If .Range("F4:F15").FormatConditions.Count = 1 Then
                    ' If the single condition is not a data bar, this cast throws and the step
                    ' fails.
                    With DirectCast(.Range("F4:F15").FormatConditions(1), Databar)
                        r.AddResult(.ShowValue = True)
                        r.AddResult(.BarFillType = XlDataBarFillType.xlDataBarFillGradient)
                        r.AddResult(.AppliesTo.Columns.Count = 1)
                        ' F4:F15 is one column by 12 rows, so a bar applied to a taller or shorter
                        ' range fails here.
                        r.AddResult(.AppliesTo.Rows.Count = 12)

                        With DirectCast(.BarColor, FormatColor)
                            r.AddResult(.ColorIndex = 33)
                            r.AddResult(CInt(.Color) = 15698432)
                            r.AddResult(CDbl(.TintAndShade) = 0)
                        End With

                    End With

                Else
                    r.AddResult(False)
                End If

                r.AddResult(.Range("F3").FormatConditions.Count = 0)
                r.AddResult(.Range("F16").FormatConditions.Count = 0)
                r.AddResult(.Range("E4:E15").FormatConditions.Count = 0)
                r.AddResult(.Range("G4:G15").FormatConditions.Count = 0)

            End With
        Catch ex As Exception
            r.AddResult(False)
        End Try

        Return r.IsRight
    End Function

    Protected Overrides Function Mark2() As Boolean
        Dim r As New clsResult

        Try
            Dim VIEW_XPS As Object = clsCommon.GetRegValue("Software\Microsoft\Office\14.0\Common\FixedFormat", "ViewFixedFormat")
            If IsNothing(VIEW_XPS) Then
                ' A missing registry value is treated as 1, which fails the check below because
                ' only 0 passes.
                VIEW_XPS = 1
            End If
            r.AddResult(CInt(VIEW_XPS) = 0)

            Dim xpsFile As IO.FileInfo = My.Computer.FileSystem.GetFileInfo(IO.Path.Combine(StudyCurrentFolderPath, "観測記録.xps"))
            r.AddResult(xpsFile.Exists)

            ' IsRight already includes the registry check, so a nonzero setting also skips the
            ' size test.
            If r.IsRight Then
                Dim len As Long = xpsFile.Length
                If Not clsMosBase.IsWinXP Then
                    ' Bounds are exclusive: outside Windows XP a file of 158,000 bytes passes
                    ' through the lower band, while on XP it fails.
                    r.AddResult(((len > 216500L) And (len < 220000L)) Or ((len > 157000L) And (len < 160500L)))
                Else
                    r.AddResult(len > 210000L And len < 230000L)
                End If

            End If
        Catch ex As Exception
            r.AddResult(False)
        End Try
        Return r.IsRight
    End Function

End Class
