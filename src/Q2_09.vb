' Grades a SmartArt graphic on the first sheet. Both methods require the sheet to hold exactly one
' shape, and that shape to be SmartArt, before reading it. Mark1 then checks the layout name and
' Mark2 checks the node count. A wrong shape count or type records False, as does any exception.
Imports Microsoft.Office.Interop.Excel

Public Class Q2_09
    Inherits clsExcelQuest

    Protected Overrides Function Mark1() As Boolean
        Dim myResult As New clsResult

        Try
            Dim sheetValue As _Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)
            If sheetValue.Shapes.Count = 1 Then
                Dim shape = sheetValue.Shapes.Item(1)
                ' A shape that is not SmartArt records False without its SmartArt property being
                ' read.
                If shape.Type = Microsoft.Office.Core.MsoShapeType.msoSmartArt Then
                    myResult.AddResult(shape.SmartArt.Layout.Name = "ボックス循環")
                Else
                    myResult.AddResult(False)
                End If
            Else
                myResult.AddResult(False)
            End If


        Catch ex As Exception
            myResult.AddResult(False)
        End Try
        Return myResult.IsRight
    End Function
    Protected Overrides Function Mark2() As Boolean
        Dim myResult As New clsResult

        Try
            Dim sheetValue As _Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)
            If sheetValue.Shapes.Count = 1 Then
                Dim shape = sheetValue.Shapes.Item(1)
                If shape.Type = Microsoft.Office.Core.MsoShapeType.msoSmartArt Then
                    ' The node count must be exactly 4.
                    myResult.AddResult(shape.SmartArt.Nodes.Count = 4)
                Else
                    myResult.AddResult(False)
                End If
            Else
                myResult.AddResult(False)
            End If

        Catch ex As Exception
            myResult.AddResult(False)
        End Try
        Return myResult.IsRight
    End Function

End Class
