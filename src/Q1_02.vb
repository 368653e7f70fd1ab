' Marks two tasks on the active workbook, each collecting conditions in a clsResult that passes
' only if all are true. Mark1 requires the "売上表" sheet to repeat only row 3 as its print title.
' Mark2 requires the second shape on the "対策" sheet to be SmartArt with a given layout, reversed
' direction and quick style. Exceptions, such as a missing sheet or shape, add False.
Imports Microsoft.Office.Interop.Excel
Imports Allevo.Office
Imports WorkSheet = Microsoft.Office.Interop.Excel._Worksheet

Public Class Q1_02
    Inherits clsExcelQuest

    Public Sub New()

    End Sub

    Protected Overrides Function Mark1() As Boolean
        Dim rs As New clsResult

        Try
            Dim pageSetup As Microsoft.Office.Interop.Excel.PageSetup = _
                                            _Excel.App.ActiveWorkbook.Sheets.Item("売上表").PageSetup
            ' タイトル設定
            rs.AddResult(pageSetup.PrintTitleRows = "$3:$3")
            ' An empty string means no title columns were set.
            rs.AddResult(pageSetup.PrintTitleColumns = "")
        Catch ex As Exception
            rs.AddResult(False)
        End Try

        Return rs.IsRight

    End Function

    Protected Overrides Function Mark2() As Boolean
        Dim rs As New clsResult
        Try
            Dim sheet As Microsoft.Office.Interop.Excel._Worksheet = _Excel.App.ActiveWorkbook.Sheets.Item("対策")
            Dim shape As Shape
            shape = sheet.Shapes.Item(2)

            ' Any other shape type fails at once, before the SmartArt properties are read.
            If shape.Type = Microsoft.Office.Core.MsoShapeType.msoSmartArt Then
                ' Layout and style names are compared as exact strings.
                rs.AddResult(shape.SmartArt.Layout.Name = "段違いステップ")
                rs.AddResult(shape.SmartArt.Reverse = Microsoft.Office.Core.MsoTriState.msoTrue)
                rs.AddResult(shape.SmartArt.QuickStyle.Name = "サンセット")
            Else
                rs.AddResult(False)
            End If
        Catch ex As Exception
            rs.AddResult(False)
        End Try
        Return rs.IsRight
    End Function
End Class
