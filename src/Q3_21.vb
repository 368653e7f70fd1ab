' Grades an Excel exercise by reading the first sheet of the active workbook through the Excel
' interop object reached via _Excel.App. Mark1 compares the displayed text of one cell per row
' against fixed expected strings, walking diagonally across columns A to I. Mark2 checks the page
' setup for separate odd and even page footers. Both record each check in a fresh clsResult and
' return its IsRight, and both turn any exception into an extra False result instead of letting it
' escape.
Imports Microsoft.Office.Interop.Excel

Public Class Q3_21
    Inherits clsExcelQuest

    ''' <summary>
    ''' Compares the sheet's data against the expected listing. Each check moves one column right
    ''' and one row down, so each block of nine starts in column A nine rows below the previous
    ''' block: A3, B4 to I11, then A12 to I20, and so on down to D105, where the checks stop partway
    ''' through a block.
    ''' </summary>
    Protected Overrides Function Mark1() As Boolean
        Dim objSheet As Microsoft.Office.Interop.Excel._Worksheet
        Dim objResult As New clsResult
        Try
            ' Sheets is indexed from 1, so this is the first sheet in tab order, whatever its
            ' name; if there is no active workbook or no sheet, the interop call throws and the
            ' Catch below records a failure.
            objSheet = DirectCast(_Excel.App.ActiveWorkbook.Sheets(1), Microsoft.Office.Interop.Excel._Worksheet)

            ' Range.Text is the value as Excel displays it after number formatting, so these
            ' checks depend on the cell format as well as the stored value; for example, a stored
            ' 150000 passes G9 only when it is shown with a thousands separator as 150,000.
            objResult.AddResult(CStr(objSheet.Range("A3").Text) = "№")
            objResult.AddResult(CStr(objSheet.Range("B4").Text) = "中央線")
            objResult.AddResult(CStr(objSheet.Range("C5").Text) = "阿佐ヶ谷")
            objResult.AddResult(CStr(objSheet.Range("D6").Text) = "6")
            objResult.AddResult(CStr(objSheet.Range("E7").Text) = "中古マンション")
            ' The expected strings for column F each end in a space, so the displayed text must
            ' include that trailing space for the check to pass.
            objResult.AddResult(CStr(objSheet.Range("F8").Text) = "26.3 ")
            objResult.AddResult(CStr(objSheet.Range("G9").Text) = "150,000")
            objResult.AddResult(CStr(objSheet.Range("H10").Text) = "270,000")
            objResult.AddResult(CStr(objSheet.Range("I11").Text) = "9")

            objResult.AddResult(CStr(objSheet.Range("A12").Text) = "48")
            objResult.AddResult(CStr(objSheet.Range("B13").Text) = "中央線")
            objResult.AddResult(CStr(objSheet.Range("C14").Text) = "荻窪")
            objResult.AddResult(CStr(objSheet.Range("D15").Text) = "4")
            objResult.AddResult(CStr(objSheet.Range("E16").Text) = "中古マンション")
            objResult.AddResult(CStr(objSheet.Range("F17").Text) = "27.8 ")
            objResult.AddResult(CStr(objSheet.Range("G18").Text) = "87,000")
            objResult.AddResult(CStr(objSheet.Range("H19").Text) = "172,000")
            objResult.AddResult(CStr(objSheet.Range("I20").Text) = "4")

            objResult.AddResult(CStr(objSheet.Range("A21").Text) = "70")
            objResult.AddResult(CStr(objSheet.Range("B22").Text) = "中央線")
            objResult.AddResult(CStr(objSheet.Range("C23").Text) = "荻窪")
            objResult.AddResult(CStr(objSheet.Range("D24").Text) = "8")
            objResult.AddResult(CStr(objSheet.Range("E25").Text) = "新築マンション")
            objResult.AddResult(CStr(objSheet.Range("F26").Text) = "26.5 ")
            objResult.AddResult(CStr(objSheet.Range("G27").Text) = "165,000")
            objResult.AddResult(CStr(objSheet.Range("H28").Text) = "330,000")
            ' The zero must actually be displayed as 0; a number format that hides zeros would
            ' make Text empty and fail this check.
            objResult.AddResult(CStr(objSheet.Range("I29").Text) = "0")

            objResult.AddResult(CStr(objSheet.Range("A30").Text) = "54")
            objResult.AddResult(CStr(objSheet.Range("B31").Text) = "中央線")
            objResult.AddResult(CStr(objSheet.Range("C32").Text) = "吉祥寺")
            objResult.AddResult(CStr(objSheet.Range("D33").Text) = "15")
            objResult.AddResult(CStr(objSheet.Range("E34").Text) = "中古マンション")
            objResult.AddResult(CStr(objSheet.Range("F35").Text) = "29.0 ")
            objResult.AddResult(CStr(objSheet.Range("G36").Text) = "90,000")
            objResult.AddResult(CStr(objSheet.Range("H37").Text) = "178,000")
            objResult.AddResult(CStr(objSheet.Range("I38").Text) = "5")

            objResult.AddResult(CStr(objSheet.Range("A39").Text) = "72")
            objResult.AddResult(CStr(objSheet.Range("B40").Text) = "中央線")
            objResult.AddResult(CStr(objSheet.Range("C41").Text) = "吉祥寺")
            objResult.AddResult(CStr(objSheet.Range("D42").Text) = "5")
            objResult.AddResult(CStr(objSheet.Range("E43").Text) = "新築マンション")
            objResult.AddResult(CStr(objSheet.Range("F44").Text) = "29.0 ")
            objResult.AddResult(CStr(objSheet.Range("G45").Text) = "104,000")
            objResult.AddResult(CStr(objSheet.Range("H46").Text) = "194,000")
            objResult.AddResult(CStr(objSheet.Range("I47").Text) = "7")

            objResult.AddResult(CStr(objSheet.Range("A48").Text) = "46")
            objResult.AddResult(CStr(objSheet.Range("B49").Text) = "中央線")
            objResult.AddResult(CStr(objSheet.Range("C50").Text) = "高円寺")
            objResult.AddResult(CStr(objSheet.Range("D51").Text) = "6")
            objResult.AddResult(CStr(objSheet.Range("E52").Text) = "中古マンション")
            objResult.AddResult(CStr(objSheet.Range("F53").Text) = "25.1 ")
            objResult.AddResult(CStr(objSheet.Range("G54").Text) = "115,000")
            objResult.AddResult(CStr(objSheet.Range("H55").Text) = "190,000")
            objResult.AddResult(CStr(objSheet.Range("I56").Text) = "0")

            objResult.AddResult(CStr(objSheet.Range("A57").Text) = "51")
            objResult.AddResult(CStr(objSheet.Range("B58").Text) = "中央線")
            objResult.AddResult(CStr(objSheet.Range("C59").Text) = "中野")
            objResult.AddResult(CStr(objSheet.Range("D60").Text) = "3")
            objResult.AddResult(CStr(objSheet.Range("E61").Text) = "中古マンション")
            objResult.AddResult(CStr(objSheet.Range("F62").Text) = "25.2 ")
            objResult.AddResult(CStr(objSheet.Range("G63").Text) = "145,000")
            objResult.AddResult(CStr(objSheet.Range("H64").Text) = "290,000")
            objResult.AddResult(CStr(objSheet.Range("I65").Text) = "5")

            objResult.AddResult(CStr(objSheet.Range("A66").Text) = "34")
            objResult.AddResult(CStr(objSheet.Range("B67").Text) = "日比谷線")
            objResult.AddResult(CStr(objSheet.Range("C68").Text) = "中目黒")
            objResult.AddResult(CStr(objSheet.Range("D69").Text) = "12")
            objResult.AddResult(CStr(objSheet.Range("E70").Text) = "中古マンション")
            objResult.AddResult(CStr(objSheet.Range("F71").Text) = "20.2 ")
            objResult.AddResult(CStr(objSheet.Range("G72").Text) = "135,000")
            objResult.AddResult(CStr(objSheet.Range("H73").Text) = "210,000")
            objResult.AddResult(CStr(objSheet.Range("I74").Text) = "8")

            objResult.AddResult(CStr(objSheet.Range("A75").Text) = "44")
            objResult.AddResult(CStr(objSheet.Range("B76").Text) = "日比谷線")
            objResult.AddResult(CStr(objSheet.Range("C77").Text) = "広尾")
            objResult.AddResult(CStr(objSheet.Range("D78").Text) = "10")
            objResult.AddResult(CStr(objSheet.Range("E79").Text) = "中古マンション")
            objResult.AddResult(CStr(objSheet.Range("F80").Text) = "23.2 ")
            objResult.AddResult(CStr(objSheet.Range("G81").Text) = "125,000")
            objResult.AddResult(CStr(objSheet.Range("H82").Text) = "290,000")
            objResult.AddResult(CStr(objSheet.Range("I83").Text) = "2")

            objResult.AddResult(CStr(objSheet.Range("A84").Text) = "81")
            objResult.AddResult(CStr(objSheet.Range("B85").Text) = "千代田線")
            objResult.AddResult(CStr(objSheet.Range("C86").Text) = "明治神宮前")
            objResult.AddResult(CStr(objSheet.Range("D87").Text) = "4")
            objResult.AddResult(CStr(objSheet.Range("E88").Text) = "中古マンション")
            objResult.AddResult(CStr(objSheet.Range("F89").Text) = "19.2 ")
            objResult.AddResult(CStr(objSheet.Range("G90").Text) = "95,000")
            objResult.AddResult(CStr(objSheet.Range("H91").Text) = "336,000")
            objResult.AddResult(CStr(objSheet.Range("I92").Text) = "0")

            objResult.AddResult(CStr(objSheet.Range("A93").Text) = "45")
            objResult.AddResult(CStr(objSheet.Range("B94").Text) = "山手線")
            objResult.AddResult(CStr(objSheet.Range("C95").Text) = "代々木")
            objResult.AddResult(CStr(objSheet.Range("D96").Text) = "5")
            objResult.AddResult(CStr(objSheet.Range("E97").Text) = "中古マンション")
            objResult.AddResult(CStr(objSheet.Range("F98").Text) = "24.2 ")
            objResult.AddResult(CStr(objSheet.Range("G99").Text) = "110,000")
            objResult.AddResult(CStr(objSheet.Range("H100").Text) = "190,000")
            objResult.AddResult(CStr(objSheet.Range("I101").Text) = "9")

            ' The final block covers only columns A through D, rows 102 to 105; cells further
            ' along this diagonal are not examined.
            objResult.AddResult(CStr(objSheet.Range("A102").Text) = "1")
            objResult.AddResult(CStr(objSheet.Range("B103").Text) = "千代田線")
            objResult.AddResult(CStr(objSheet.Range("C104").Text) = "代々木公園")
            objResult.AddResult(CStr(objSheet.Range("D105").Text) = "7")
        Catch ex As Exception
            ' Reached when any cell access throws; checks added before the failure stay in
            ' objResult alongside this False.
            objResult.AddResult(False)
        End Try
        Return objResult.IsRight
    End Function

    ''' <summary>
    ''' Checks that odd and even pages have separate footers with the page number on opposite sides:
    ''' the left footer on odd pages and the right footer on even pages. Every other header and
    ''' footer section must be empty.
    ''' </summary>
    Protected Overrides Function Mark2() As Boolean
        Dim PaS As PageSetup
        Dim objResult As New clsResult
        Try
            PaS = DirectCast(_Excel.App.ActiveWorkbook.Sheets(1), Microsoft.Office.Interop.Excel._Worksheet).PageSetup

            ' Unless OddAndEvenPagesHeaderFooter is set, Excel prints the main header and footer
            ' on every page, so the EvenPage checks below would not describe what prints.
            objResult.AddResult(PaS.OddAndEvenPagesHeaderFooter)
            objResult.AddResult(PaS.LeftHeader = "")
            objResult.AddResult(PaS.CenterHeader = "")
            objResult.AddResult(PaS.RightHeader = "")
            ' &P is Excel's header and footer code for the current page number; the comparison is
            ' exact, so any added text or formatting codes in this section fail it.
            objResult.AddResult(PaS.LeftFooter = "&P")
            objResult.AddResult(PaS.CenterFooter = "")
            objResult.AddResult(PaS.RightFooter = "")
            ' Once the odd and even option is on, the main header and footer properties above
            ' apply to odd pages. Even pages are read through EvenPage, where each section is a
            ' HeaderFooter object whose string is in its Text property.
            objResult.AddResult(PaS.EvenPage.LeftHeader.Text = "")
            objResult.AddResult(PaS.EvenPage.CenterHeader.Text = "")
            objResult.AddResult(PaS.EvenPage.RightHeader.Text = "")
            objResult.AddResult(PaS.EvenPage.LeftFooter.Text = "")
            objResult.AddResult(PaS.EvenPage.CenterFooter.Text = "")
            ' The even-page footer puts the page number on the right, opposite the odd-page left
            ' footer, so the page number alternates sides between facing pages.
            objResult.AddResult(PaS.EvenPage.RightFooter.Text = "&P")
        Catch ex As Exception
            ' As in Mark1, an interop failure such as a missing active workbook appends False
            ' after whatever checks have already run.
            objResult.AddResult(False)
        End Try
        Return objResult.IsRight
    End Function

End Class
