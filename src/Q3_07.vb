' Grades the first worksheet of the active workbook: Mark1 requires C11 to keep its exact text
' with no hyperlink, and Mark2 checks the type of a shape.
Imports Microsoft.Office.Interop
Public Class Q3_07
    Inherits clsExcelQuest

    Protected Overrides Function Mark1() As Boolean
        Dim r As New clsResult
        Try
            With CType(_Excel.App.ActiveWorkbook.Sheets(1), Excel._Worksheet)
                r.AddResult(.Range("C11").Hyperlinks.Count = 0)
                r.AddResult(.Range("C11").Text = "山本恵子（京都和紙協会理事）")
            End With

        Catch ex As Exception
            r.AddResult(False)
        End Try
        Return r.IsRight
    End Function

    Protected Overrides Function Mark2() As Boolean
        Dim r As New clsResult
        Try
            With CType(_Excel.App.ActiveWorkbook.Sheets(1), Excel._Worksheet)
                ' Index 2 is the second shape in the sheet's collection; with fewer shapes the
                ' call throws and the catch records False.
                r.AddResult(.Shapes.Range(2).AutoShapeType = Office.Core.MsoAutoShapeType.msoShapeRoundedRectangle)
            End With
        Catch ex As Exception
            r.AddResult(False)
        End Try
        Return r.IsRight
    End Function
End Class
