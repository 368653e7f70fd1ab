' Grades three steps of an Excel exercise by inspecting the active workbook through Office
' interop. Each MarkN builds a fresh clsResult, adds pass/fail values, and returns its IsRight.
' Any exception inside a check is recorded as a single False result instead of propagating. Mark3
' temporarily changes what the workbook shows, so it saves the current display in a custom view
' and restores it afterward.
Imports Microsoft.VisualBasic
Imports System
Imports Microsoft.Office.Interop
Imports MOS2010.clsOfficeQuest

Public Class Q5_05 : Inherits clsExcelQuest
    '①
    Protected Overrides Function Mark1() As Boolean
        Dim oRes As New clsResult()

        Try
            Dim objWb As Excel.Workbook = _Excel.App.ActiveWorkbook
            Dim isExists As Boolean = False
            ' Every worksheet is visited with no early exit. A sheet passes when CompStr accepts
            ' its name and its used range spans more than one cell, so an empty sheet with the
            ' right name does not count.
            For Each objWs As Excel.Worksheet In objWb.Worksheets
                If objWs.UsedRange.Count > 1 AndAlso CompStr(objWs.Name, "試験結果") Then
                    isExists = True
                End If
            Next

            oRes.AddResult(isExists)
        Catch ex As Exception
            oRes.AddResult(False)
        End Try

        Return oRes.IsRight
    End Function
    '②
    Protected Overrides Function Mark2() As Boolean
        Dim oRes As New clsResult()

        Try
            Dim objWb As Excel.Workbook = _Excel.App.ActiveWorkbook

            ' シートが１つだけでデータがシートに入力されている
            oRes.AddResult(objWb.Worksheets.Count = 1)
            ' Sheets(1) returns an untyped object, hence the CType. With exactly one sheet, this
            ' is the sheet counted on the line above.
            oRes.AddResult(CType(objWb.Sheets(1), Excel.Worksheet).UsedRange.Count > 1)
        Catch ex As Exception
            oRes.AddResult(False)
        End Try

        Return oRes.IsRight
    End Function

    Protected Overrides Function Mark3() As Boolean
        Dim oRes As New clsResult()

        Try
            Dim objWb As Excel.Workbook = _Excel.App.ActiveWorkbook
            Dim objWs As Excel.Worksheet = objWb.Sheets(1)

            ' D列とH列が表示されている
            ' E列からG列までが、すべて非表示
            oRes.AddResult(objWb.CustomViews("データの抽出").RowColSettings)

            ' The view is shown only when it exists and stores row and column settings. Looking up
            ' a missing view throws and lands in the outer Catch.
            If oRes.IsRight Then
                ' The current display is captured first so the Finally block can put the workbook
                ' back, however the checks end.
                objWb.CustomViews.Add("____VELROVIK_CHECK____", System.Reflection.Missing.Value, System.Reflection.Missing.Value)
                Try
                    objWb.CustomViews("データの抽出").Show()
                    ' 理系
                    oRes.AddResult(Not objWs.Columns("D").Hidden)
                    oRes.AddResult(objWs.Columns("E:G").Hidden)
                    ' 文系
                    oRes.AddResult(Not objWs.Columns("H").Hidden)

                    If objWs.AutoFilterMode Then
                        Dim filter As Excel.AutoFilter = objWs.AutoFilter
                        ' The filter must start at A3 and cover 15 columns, that is, A through O.
                        oRes.AddResult(filter.Range.Column = 1)
                        oRes.AddResult(filter.Range.Row = 3)
                        oRes.AddResult(filter.Range.Columns.Count = 15)
                    Else
                        oRes.AddResult(False)
                    End If

                Catch ex As Exception
                    oRes.AddResult(False)
                Finally
                    ' This runs even after a failed check. Showing and then deleting the view
                    ' leaves the display and the view list as they were before marking.
                    objWb.CustomViews("____VELROVIK_CHECK____").Show()
                    objWb.CustomViews("____VELROVIK_CHECK____").Delete()
                End Try
            End If

        Catch ex As Exception
            oRes.AddResult(False)
        End Try

        Return oRes.IsRight
    End Function

End Class
