' Grades the active workbook through Excel interop. Each check adds a result to a clsResult, the
' method returns its IsRight, and any exception is recorded as a failure. Mark1 finds which of
' three accepted formula forms D6 uses on the first sheet. It then requires D7:D10 to follow that
' same form, plus fixed contents in D5, D11, C6 and E10. Mark2 compares the font colour and font
' name of the workbook style タイトル.
Imports Excel = Microsoft.Office.Interop.Excel

Public Class Q1_21
    Inherits clsExcelQuest

    Protected Overrides Function Mark1() As Boolean
        Dim ret As New clsResult
        Dim col As Integer
        Dim ws As Excel.Worksheet
        Try
            ws = _Excel.App.ActiveWorkbook.Sheets(1)

            'まず何列目の範囲か調べる
            col = 0
            If CStr(ws.Range("D6").Formula) = "=C6/$C$3" Then
                col = 1
            ElseIf CStr(ws.Range("D6").Formula) = "=C6/C$3" Then
                col = 2
            ElseIf CStr(ws.Range("D6").Formula) = "=C6/SUM($C$6:$C$10)" Then
                col = 3
            End If

            ' col stays 0 when D6 matches none of the three forms, so the check fails at once.
            ' Example: D6 = =C6/C$3 sets col to 2, so D8 must then read exactly =C8/C$3.
            If col > 0 Then

                For r As Integer = 7 To 10
                    If col = 1 Then
                        ret.AddResult(CStr(ws.Range("D" & r).Formula) = "=C" & r & "/$C$3")
                    ElseIf col = 2 Then
                        ret.AddResult(CStr(ws.Range("D" & r).Formula) = "=C" & r & "/C$3")
                    Else
                        ret.AddResult(CStr(ws.Range("D" & r).Formula) = "=C" & r & "/SUM($C$6:$C$10)")
                    End If

                Next

                ret.AddResult(CStr(ws.Range("D5").Formula) = "構成比")
                ret.AddResult(CStr(ws.Range("D11").Formula) = "")

                ' C6 must sum B7 across the sheets from 1Q to 4Q as a 3-D reference, written
                ' exactly this way.
                ret.AddResult(CStr(ws.Range("C6").Formula) = "=SUM('1Q:4Q'!B7)")
                ret.AddResult(CStr(ws.Range("E10").Formula) = "")
            Else
                ret.AddResult(False)
            End If
        Catch ex As Exception
            ret.AddResult(False)
        End Try
        Return ret.IsRight
    End Function

    Protected Overrides Function Mark2() As Boolean
        Dim ret As New clsResult
        Try
            Dim book As Excel.Workbook
            Dim style As Excel.Style
            book = _Excel.App.ActiveWorkbook
            style = book.Styles("タイトル")
            If IsNothing(style) = False Then
                ret.AddResult(CInt(style.Font.Color) = 5395100)
                ret.AddResult(clsOfficeQuest.CompStr(style.Font.Name, "HGPｺﾞｼｯｸE"))
            Else
                ret.AddResult(False)
            End If
        Catch ex As Exception
            ret.AddResult(False)
        End Try
        Return ret.IsRight
    End Function
End Class
