' Grades two shapes on the first sheet, each found by its exact name; Shapes.Item throws for an
' unknown name, and the Catch records a failure.
Imports Microsoft.Office.Interop
Public Class Q2_17
    Inherits clsExcelQuest

    '指定した図形に指定した文字が入力されている
    Protected Overrides Function Mark1() As Boolean
        Dim result As New clsResult()
        Try
            Dim sheet As Excel._Worksheet
            sheet = _Excel.App.ActiveWorkbook.Sheets(1)

            Dim sh As Excel.Shape
            sh = sheet.Shapes.Item("角丸四角形 2")
            ' The text must match exactly, with no extra spaces or line breaks.
            result.AddResult(sh.TextFrame2.TextRange.Text = "分類別在庫数")
        Catch ex As Exception
            result.AddResult(False)
        End Try
        Return result.IsRight
    End Function

    '指定した図形をコード通り変更されている
    Protected Overrides Function Mark2() As Boolean
        Dim result As New clsResult()
        Try
            Dim sheet As Excel._Worksheet
            sheet = _Excel.App.ActiveWorkbook.Sheets(1)

            Dim sh As Excel.Shape
            sh = sheet.Shapes.Item("円/楕円 1")
            ' The shape must keep the name 円/楕円 1 while its type becomes a rounded rectangle, so
            ' the original shape has to be changed rather than replaced by one under another name.
            result.AddResult(sh.AutoShapeType = Office.Core.MsoAutoShapeType.msoShapeRoundedRectangle)
        Catch ex As Exception
            result.AddResult(False)
        End Try
        Return result.IsRight
    End Function
End Class
