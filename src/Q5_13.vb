' Grades a shape's picture effect and a workbook style in the active workbook, adding checks to a
' clsResult and returning IsRight; any exception counts as failure.
Imports Microsoft.Office.Interop.Excel

''' <summary>
''' 5_13 シェイプの書式設定
''' </summary>
Public Class Q5_13
    Inherits clsExcelQuest

    Protected Overrides Function Mark1() As Boolean
        Dim objResult As New clsResult

        Try
            Dim sheet As _Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)
            Dim shape As Microsoft.Office.Interop.Excel.Shape = sheet.Shapes.Item(1)
            Dim boolCheck As Boolean = False

            ' Only the first sharpen/soften effect on the first shape is examined, and its
            ' SharpenSoften parameter must equal 0.5. With no such effect, boolCheck stays False
            ' and the part fails.
            If shape.Fill.PictureEffects.Count >= 1 Then
                For Each pe As Microsoft.Office.Core.PictureEffect In shape.Fill.PictureEffects
                    If pe.Type = Microsoft.Office.Core.MsoPictureEffectType.msoEffectSharpenSoften Then
                        objResult.AddResult(pe.EffectParameters.Item("SharpenSoften").Value = 0.5)
                        boolCheck = True
                        Exit For
                    End If
                Next
            End If
            objResult.AddResult(boolCheck)

        Catch ex As Exception
            objResult.AddResult(False)
        End Try

        Return objResult.IsRight

    End Function

    Protected Overrides Function Mark2() As Boolean
        Dim objResult As New clsResult

        Try
            Dim wk As Microsoft.Office.Interop.Excel.Workbook = _Excel.App.ActiveWorkbook
            Dim objStyleh As Microsoft.Office.Interop.Excel.Style
            ' Styles.Item throws for a missing style name, which the Catch records as False.
            ' Otherwise the ハイパーリンク style must have no underline and one fixed font colour value.
            objStyleh = wk.Styles.Item("ハイパーリンク")

            If Not IsNothing(objStyleh) Then
                objResult.AddResult(objStyleh.Font.Underline = Microsoft.Office.Interop.Excel.Constants.xlNone)
                objResult.AddResult(objStyleh.Font.Color = 15773696)
            Else
                objResult.AddResult(False)
            End If

        Catch ex As Exception
            objResult.AddResult(False)
        End Try

        Return objResult.IsRight

    End Function

End Class
