' Grades number-format tasks on the first sheet of the active workbook. Each mark checks the
' format string of a target range, then confirms that neighbouring cells do not carry it, so
' formatting applied too widely fails. Any exception adds a failure.
Imports Microsoft.Office.Interop

Public Class Q3_17
    Inherits clsExcelQuest

    Protected Overrides Function Mark1() As Boolean
        Dim ret As New clsResult 'Mark1
        Try
            Dim sh As Excel._Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)
            ' The whole range's NumberFormat is read at once, so it matches only when every cell
            ' in B4:B59 shares this format.
            ret.AddResult(CStr(sh.Range("B4:B59").NumberFormat) = "@""線""")
            ret.AddResult(Not CStr(sh.Range("B3").NumberFormat) = "@""線""")
            ret.AddResult(Not CStr(sh.Range("B60").NumberFormat) = "@""線""")
            ret.AddResult(Not CStr(sh.Range("A4").NumberFormat) = "@""線""")
            ret.AddResult(Not CStr(sh.Range("C59").NumberFormat) = "@""線""")

        Catch ex As Exception
            ret.AddResult(False)
        End Try
        Return ret.IsRight
    End Function

    Protected Overrides Function Mark2() As Boolean
        Dim ret As New clsResult
        Try
            Dim sh As Excel._Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)
            ' Two spellings of the same literal suffix are accepted: one quoted as a whole and one
            ' split into two quoted pieces.
            ret.AddResult(CStr(sh.Range("I1").NumberFormat) = "yyyy/mm/dd""現在""" Or CStr(sh.Range("I1").NumberFormat) = "yyyy/mm/dd""現""""在""")
            ret.AddResult(Not CStr(sh.Range("H1").NumberFormat) = "yyyy/mm/dd""現在""")
            ret.AddResult(Not CStr(sh.Range("J1").NumberFormat) = "yyyy/mm/dd""現在""")
            ret.AddResult(Not CStr(sh.Range("I2").NumberFormat) = "yyyy/mm/dd""現在""")

            ret.AddResult(Not CStr(sh.Range("H1").NumberFormat) = "yyyy/mm/dd""現""""在""")
            ret.AddResult(Not CStr(sh.Range("J1").NumberFormat) = "yyyy/mm/dd""現""""在""")
            ret.AddResult(Not CStr(sh.Range("I2").NumberFormat) = "yyyy/mm/dd""現""""在""")

        Catch ex As Exception
            ret.AddResult(False)
        End Try

        Return ret.IsRight
    End Function
End Class
