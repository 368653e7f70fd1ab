' Grades shape edits on the first sheet of the active workbook. Mark1 checks the first shape's
' rotation and size, and Mark2 checks a brightness/contrast picture effect on the second shape.
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Core

Public Class Q3_18
    Inherits clsExcelQuest

    Protected Overrides Function Mark1() As Boolean
        Dim ret As New clsResult 'Mark1

        Try
            Dim sh As Shape = CType(_Excel.App.ActiveWorkbook.Sheets(1), Microsoft.Office.Interop.Excel._Worksheet).Shapes.Item(1)
            ret.AddResult(sh.Rotation = 90)
            ' Strict bounds on both sides give a 0.1-point window, so a height of 120.75 passes
            ' while 120.7 itself fails.
            ret.AddResult(sh.Height > 120.7F)
            ret.AddResult(sh.Height < 120.8F)
            ret.AddResult(sh.Width > 156.4F)
            ret.AddResult(sh.Width < 156.5F)

        Catch ex As Exception
            ret.AddResult(False)
        End Try

        Return ret.IsRight
    End Function

    Protected Overrides Function Mark2() As Boolean
        Dim ret As New clsResult 'Mark2

        Try
            Dim sh As Shape = CType(_Excel.App.ActiveWorkbook.Sheets(1), Microsoft.Office.Interop.Excel._Worksheet).Shapes.Item(2)
            Dim flg As Boolean = False
            ' flg records whether a brightness/contrast effect was found; if there is none, the
            ' value checks are never added and only the False from flg records the failure.
            If sh.Fill.PictureEffects.Count >= 1 Then
                For Each peBrightness As PictureEffect In sh.Fill.PictureEffects
                    If peBrightness.Type = MsoPictureEffectType.msoEffectBrightnessContrast Then
                        ret.AddResult(CDbl(peBrightness.EffectParameters.Item("Contrast").Value) = 0.2)
                        ret.AddResult(CDbl(peBrightness.EffectParameters.Item("Brightness").Value) = -0.2)
                        flg = True
                        Exit For
                    End If
                Next
            End If
            ret.AddResult(flg)

        Catch ex As Exception
            ret.AddResult(False)
        End Try
        Return ret.IsRight
    End Function

End Class
