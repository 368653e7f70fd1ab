' Grades three Excel exercises by reading the active workbook through _Excel.App: sparklines and
' number formats (Q3_22), copied cells and function arguments (Q3_23), and a copied sheet's
' formatting plus the window layout (Q3_24). Each MarkN override builds its own clsResult and adds
' one Boolean per check. It turns any exception into a single False entry and returns IsRight as
' its verdict. The methods share no state beyond the open workbook, so they can be called in any
' order. Exact-match helpers such as CompRange, getArgList, isSameList and CompStringProperty are
' called but not defined here.
Imports Microsoft.Office.Interop

''' <summary>
''' Checks the sheets named "2010年度" and "2011年度": a sparkline group in column G of the first, and a
''' number format common to both.
''' </summary>
Public Class Q3_22 : Inherits clsExcelQuest

    Protected Overrides Function Mark1() As Boolean
        
        Dim myResult As New clsResult
        
        Try
            Dim myWorksheet As Excel._Worksheet
            ' The sheet is looked up by name, so a renamed or missing sheet throws, and the Catch
            ' records that as a failure.
            myWorksheet = _Excel.App.ActiveWorkbook.Sheets("2010年度")
            
            ' Only the first sparkline group that touches G4:G11 is inspected. When there is none,
            ' no check is added, and the result then depends on what IsRight returns for an empty
            ' clsResult.
            If myWorksheet.Range("G4:G11").SparklineGroups.Count >= 1 Then
                Dim mySparklineGroup As Excel.SparklineGroup = myWorksheet.Range("G4:G11").SparklineGroups(1)
                
                ' This is a plain string comparison, so a source reference written in any other
                ' form than "B4:E11" fails.
                myResult.AddResult(mySparklineGroup.SourceData = "B4:E11")
                myResult.AddResult(mySparklineGroup.Type = Excel.XlSparkType.xlSparkLine)
                ' The line sparkline must also have its data-point markers switched on.
                myResult.AddResult(mySparklineGroup.Points.Markers.Visible)
                
            End If
            
            
        Catch ex As Exception
            myResult.AddResult(False)
            
        End Try
        Return myResult.IsRight
    End Function
    Protected Overrides Function Mark2() As Boolean
        
        Dim myResult As New clsResult
        
        Try
            ' Either of these two formats is accepted. They are tried in order, and the first one
            ' that passes every check on both sheets wins.
            Dim myFormats As String() = {"#,##0;[赤]-#,##0", "#,##0_ "}
            Dim myWorksheet2010 As Excel._Worksheet = _Excel.App.ActiveWorkbook.Sheets("2010年度")
            Dim myWorksheet2011 As Excel._Worksheet = _Excel.App.ActiveWorkbook.Sheets("2011年度")
            
            Dim myflag As Boolean = False
            
            For Each myFormat As String In myFormats
                
                ' A fresh clsResult for each candidate keeps failures of one format from counting
                ' against the next. Because all ten checks share one format, using a different
                ' accepted format on each sheet fails.
                Dim myResult2 As New clsResult
                With myWorksheet2010
                    ' Read over the whole block, NumberFormat gives back one format string only
                    ' when every cell in B4:F11 has the same format, so the block must be
                    ' formatted uniformly.
                    myResult2.AddResult(.Range("B4:F11").NumberFormat = myFormat)
                    ' B3, B12, A4 and G11 lie just above, below, left and right of the block and
                    ' must not carry the format. For example, formatting all of column B makes B3
                    ' match, so the check fails.
                    myResult2.AddResult(.Range("B3").NumberFormat <> myFormat)
                    myResult2.AddResult(.Range("B12").NumberFormat <> myFormat)
                    myResult2.AddResult(.Range("A4").NumberFormat <> myFormat)
                    myResult2.AddResult(.Range("G11").NumberFormat <> myFormat)
                End With
                
                With myWorksheet2011
                    myResult2.AddResult(.Range("B4:F11").NumberFormat = myFormat)
                    myResult2.AddResult(.Range("B3").NumberFormat <> myFormat)
                    myResult2.AddResult(.Range("B12").NumberFormat <> myFormat)
                    myResult2.AddResult(.Range("A4").NumberFormat <> myFormat)
                    myResult2.AddResult(.Range("G11").NumberFormat <> myFormat)
                End With
                
                ' One fully passing candidate is enough, so the loop stops here and leaves myflag
                ' as the only entry in the outer result.
                If myResult2.IsRight Then
                    myflag = True
                    Exit For
                End If
                
            Next
            myResult.AddResult(myflag)
            
        Catch ex As Exception
            myResult.AddResult(False)
            
        End Try
        Return myResult.IsRight
        
    End Function
End Class

''' <summary>
''' Checks that cell A18's formatting was copied into the two new label rows, and that B21 and B22
''' hold AVERAGE and MIN over the four data blocks.
''' </summary>
Public Class Q3_23 : Inherits clsExcelQuest
    
    ''' <summary>
    ''' A21 and A22 must match A18 in every compared aspect and show "平均" and "最低". A20, A23 and B21
    ''' must differ from A18, which shows the copy reached exactly those two cells.
    ''' </summary>
    Protected Overrides Function Mark1() As Boolean
        
        Dim myResult As New clsResult
        
        Try
            Dim myWorksheet As Excel._Worksheet
            myWorksheet = _Excel.App.ActiveWorkbook.Sheets(1)
            
            myResult.AddResult(CompRange(myWorksheet.Range("A18"), myWorksheet.Range("A21"), CompRangeStatuses.All))
            myResult.AddResult(myWorksheet.Range("A21").Text = "平均")
            myResult.AddResult(CompRange(myWorksheet.Range("A18"), myWorksheet.Range("A22"), CompRangeStatuses.All))
            myResult.AddResult(myWorksheet.Range("A22").Text = "最低")
            myResult.AddResult(Not CompRange(myWorksheet.Range("A18"), myWorksheet.Range("A20"), CompRangeStatuses.All))
            ' A20 and A23 must also show no text, so the labels sit in A21 and A22 rather than one
            ' row off.
            myResult.AddResult(myWorksheet.Range("A20").Text = "")
            myResult.AddResult(Not CompRange(myWorksheet.Range("A18"), myWorksheet.Range("A23"), CompRangeStatuses.All))
            myResult.AddResult(myWorksheet.Range("A23").Text = "")
            myResult.AddResult(Not CompRange(myWorksheet.Range("A18"), myWorksheet.Range("B21"), CompRangeStatuses.All))
            
        Catch ex As Exception
            myResult.AddResult(False)
            
        End Try
        
        Return myResult.IsRight
        
    End Function
    Protected Overrides Function Mark2() As Boolean
        
        Dim myResult As New clsResult
        
        Try
            Dim myWorksheet As Excel._Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)
            
            Dim myTestList() As String = {"B4:B6", "B8:B10", "B12:B14", "B16:B18"}
            
            ' getArgList pulls the arguments of the AVERAGE call out of B21's formula text.
            ' Nothing is treated as "no AVERAGE call found" and fails the check.
            Dim myargLists() As String = getArgList("AVERAGE", myWorksheet.Range("B21").Formula)
            
            If Not IsNothing(myargLists) Then
                ' For example, =AVERAGE(B4:B6,B8:B10,B12:B14,B16:B18) produces the four block
                ' references listed above, which isSameList then compares with myTestList.
                myResult.AddResult(isSameList(myTestList, myargLists))
            Else
                myResult.AddResult(False)
            End If
            
        Catch ex As Exception
            myResult.AddResult(False)
            
        End Try
        
        Return myResult.IsRight
        
    End Function
    Protected Overrides Function Mark3() As Boolean
        
        Dim myResult As New clsResult
        
        Try
            Dim myWorksheet As Excel._Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)
            
            Dim myTestList() As String = {"F4:F6", "F8:F10", "F12:F14", "F16:F18"}
            
            ' The same argument check as Mark2, but for MIN in B22, whose arguments must be the
            ' column F blocks rather than column B.
            Dim myargLists() As String = getArgList("MIN", myWorksheet.Range("B22").Formula)
            
            If Not IsNothing(myargLists) Then
                myResult.AddResult(isSameList(myTestList, myargLists))
            Else
                myResult.AddResult(False)
            End If
            
        Catch ex As Exception
            myResult.AddResult(False)
            
        End Try
        
        Return myResult.IsRight
        
    End Function
End Class

''' <summary>
''' Checks that the "10月" sheet was copied to "11月" and then adapted, and that two windows on the
''' same file are stacked one above the other.
''' </summary>
Public Class Q3_24 : Inherits clsExcelQuest
    
    Protected Overrides Function Mark1() As Boolean
        
        Dim myResult As New clsResult
        
        Try
            Dim my10Worksheet As Excel._Worksheet = _Excel.App.ActiveWorkbook.Sheets("10月")
            Dim my11Worksheet As Excel._Worksheet = _Excel.App.ActiveWorkbook.Sheets("11月")
            
            ' Rows 4 to 13 of columns A and B must show the same text on both sheets, since the
            ' copy keeps those columns unchanged.
            For i As Integer = 4 To 13
                myResult.AddResult(CompStringProperty(my10Worksheet.Range("A" & i).Text, my11Worksheet.Range("A" & i).Text))
                myResult.AddResult(CompStringProperty(my10Worksheet.Range("B" & i).Text, my11Worksheet.Range("B" & i).Text))
                
                ' The loop stops at the first mismatching row, because every later block is
                ' skipped once IsRight turns false.
                If Not myResult.IsRight Then
                    Exit For
                End If
                
            Next
            
            ' Column C of the new sheet must be emptied, and the three title cells must show
            ' exactly the updated texts.
            myResult.AddResult(my11Worksheet.Range("C4:C13").Text = "")
            myResult.AddResult(my11Worksheet.Range("A1").Text = "海外航空券優待価格表（11月分）")
            myResult.AddResult(my11Worksheet.Range("E1").Text = "11月1日現在")
            myResult.AddResult(my11Worksheet.Range("F1").Text = "1$ = 95.00円")
            
            ' Each formatting stage below runs only while all earlier checks pass, so the first
            ' failing stage ends the grading.
            If myResult.IsRight Then
                ' B3 is the header cell. Its alignment, font, fill, number format and lock state
                ' must match the fixed values, and C3 must have the same borders as B3.
                Dim myRangeB3 As Excel.Range = my11Worksheet.Range("B3")
                Dim myRangeC3 As Excel.Range = my11Worksheet.Range("C3")
                myResult.AddResult(myRangeB3.HorizontalAlignment = Excel.Constants.xlCenter)
                myResult.AddResult(myRangeB3.VerticalAlignment = Excel.Constants.xlCenter)
                myResult.AddResult(Not myRangeB3.WrapText)
                myResult.AddResult(Not myRangeB3.AddIndent)
                myResult.AddResult(myRangeB3.IndentLevel = 0)
                myResult.AddResult(Not myRangeB3.ShrinkToFit)
                myResult.AddResult(myRangeB3.ReadingOrder = Excel.Constants.xlContext)
                myResult.AddResult(Not myRangeB3.MergeCells)
                myResult.AddResult(myRangeB3.NumberFormat = "G/標準")
                myResult.AddResult(myRangeB3.Font.Color = Excel.XlRgbColor.rgbWhite)
                myResult.AddResult(myRangeB3.Font.Name = "ＭＳ Ｐゴシック")
                myResult.AddResult(myRangeB3.Font.Size = 10)
                myResult.AddResult(myRangeB3.Font.Bold)
                ' Fill colour and pattern colour are compared as raw RGB integers, so only the
                ' exact colour passes.
                myResult.AddResult(myRangeB3.Interior.Color = 7640481)
                myResult.AddResult(myRangeB3.Interior.Pattern = Excel.Constants.xlSolid)
                myResult.AddResult(myRangeB3.Interior.PatternColor = 7640481)
                myResult.AddResult(myRangeB3.Locked)
                
                myResult.AddResult(CompRange(myRangeB3, myRangeC3, CompRangeStatuses.Border))
            End If
            
            If myResult.IsRight Then
                ' Rows 4, 6, 8, 10 and 12 form the tinted band. Each multi-area range is read as
                ' one Range, and C's borders must match B's.
                Dim myRangeB As Excel.Range = my11Worksheet.Range("B4,B6,B8,B10,B12")
                Dim myRangeC As Excel.Range = my11Worksheet.Range("C4,C6,C8,C10,C12")
                myResult.AddResult(myRangeB.HorizontalAlignment = Excel.XlHAlign.xlHAlignGeneral)
                myResult.AddResult(myRangeB.VerticalAlignment = Excel.Constants.xlCenter)
                myResult.AddResult(Not myRangeB.WrapText)
                myResult.AddResult(Not myRangeB.AddIndent)
                myResult.AddResult(myRangeB.IndentLevel = 0)
                myResult.AddResult(Not myRangeB.ShrinkToFit)
                myResult.AddResult(myRangeB.ReadingOrder = Excel.Constants.xlContext)
                myResult.AddResult(Not myRangeB.MergeCells)
                myResult.AddResult(myRangeB.NumberFormat = "G/標準")
                myResult.AddResult(myRangeB.Font.Color = 0)
                myResult.AddResult(myRangeB.Font.Name = "ＭＳ Ｐゴシック")
                myResult.AddResult(myRangeB.Font.Size = 11)
                myResult.AddResult(Not myRangeB.Font.Bold)
                myResult.AddResult(myRangeB.Interior.Color = 14936812)
                myResult.AddResult(myRangeB.Interior.Pattern = Excel.Constants.xlSolid)
                myResult.AddResult(myRangeB.Interior.PatternColor = 14936812)
                myResult.AddResult(myRangeB.Locked)
                
                myResult.AddResult(CompRange(myRangeB, myRangeC, CompRangeStatuses.Border))
            End If
            
            If myResult.IsRight Then
                ' Rows 5, 7, 9, 11 and 13 form the other band: white fill with no pattern,
                ' otherwise the same font and alignment as the tinted rows.
                Dim myRangeB As Excel.Range = my11Worksheet.Range("B5,B7,B9,B11,B13")
                Dim myRangeC As Excel.Range = my11Worksheet.Range("C5,C7,C9,C11,C13")
                myResult.AddResult(myRangeB.HorizontalAlignment = Excel.XlHAlign.xlHAlignGeneral)
                myResult.AddResult(myRangeB.VerticalAlignment = Excel.Constants.xlCenter)
                myResult.AddResult(Not myRangeB.WrapText)
                myResult.AddResult(Not myRangeB.AddIndent)
                myResult.AddResult(myRangeB.IndentLevel = 0)
                myResult.AddResult(Not myRangeB.ShrinkToFit)
                myResult.AddResult(myRangeB.ReadingOrder = Excel.Constants.xlContext)
                myResult.AddResult(Not myRangeB.MergeCells)
                myResult.AddResult(myRangeB.NumberFormat = "G/標準")
                myResult.AddResult(myRangeB.Font.Color = 0)
                myResult.AddResult(myRangeB.Font.Name = "ＭＳ Ｐゴシック")
                myResult.AddResult(myRangeB.Font.Size = 11)
                myResult.AddResult(Not myRangeB.Font.Bold)
                myResult.AddResult(myRangeB.Interior.Color = Excel.XlRgbColor.rgbWhite)
                myResult.AddResult(myRangeB.Interior.Pattern = Excel.Constants.xlNone)
                myResult.AddResult(myRangeB.Interior.PatternColor = 0)
                myResult.AddResult(myRangeB.Locked)
                
                myResult.AddResult(CompRange(myRangeB, myRangeC, CompRangeStatuses.Border))
            End If
            
            If myResult.IsRight Then
                ' Rows(...) and Columns(...) return Object through the indexer, hence the
                ' DirectCast to reach Height and Width. Heights and widths are in points and must
                ' match exactly, so a width of 104.3 instead of 104.25 fails.
                myResult.AddResult(DirectCast(my11Worksheet.Rows("3"), Excel.Range).Height = 13.5)
                myResult.AddResult(DirectCast(my11Worksheet.Rows("4"), Excel.Range).Height = 13.5)
                myResult.AddResult(DirectCast(my11Worksheet.Rows("5"), Excel.Range).Height = 13.5)
                myResult.AddResult(DirectCast(my11Worksheet.Rows("6"), Excel.Range).Height = 13.5)
                myResult.AddResult(DirectCast(my11Worksheet.Rows("7"), Excel.Range).Height = 13.5)
                myResult.AddResult(DirectCast(my11Worksheet.Rows("8"), Excel.Range).Height = 13.5)
                myResult.AddResult(DirectCast(my11Worksheet.Rows("9"), Excel.Range).Height = 13.5)
                myResult.AddResult(DirectCast(my11Worksheet.Rows("10"), Excel.Range).Height = 13.5)
                myResult.AddResult(DirectCast(my11Worksheet.Rows("11"), Excel.Range).Height = 13.5)
                myResult.AddResult(DirectCast(my11Worksheet.Rows("12"), Excel.Range).Height = 13.5)
                myResult.AddResult(DirectCast(my11Worksheet.Rows("13"), Excel.Range).Height = 13.5)
                myResult.AddResult(DirectCast(my11Worksheet.Rows("14"), Excel.Range).Height = 13.5)
                
                myResult.AddResult(DirectCast(my11Worksheet.Columns("A"), Excel.Range).Width = 35.25)
                myResult.AddResult(DirectCast(my11Worksheet.Columns("B"), Excel.Range).Width = 104.25)
                myResult.AddResult(DirectCast(my11Worksheet.Columns("C"), Excel.Range).Width = 75.75)
                myResult.AddResult(DirectCast(my11Worksheet.Columns("D"), Excel.Range).Width = 75.75)
                
            End If
            
        Catch ex As Exception
            myResult.AddResult(False)
            
        End Try
        
        Return myResult.IsRight
        
    End Function
    ''' <summary>
    ''' Passes when exactly two windows are open, both on the exam file, one showing "10月" and the
    ''' other "11月", arranged one above the other.
    ''' </summary>
    Protected Overrides Function Mark2() As Boolean
        
        Dim myWindow1 As Excel.Window = Nothing
        Dim myWindow2 As Excel.Window = Nothing
        
        
        Dim myResult As New clsResult
        
        Try
            ' Windows opened on the same workbook get captions ending in ":1" and ":2". Matching
            ' by caption finds both windows, whatever order they are listed in.
            For Each myWindow As Excel.Window In _Excel.App.Windows
                
                If myWindow.Caption = _ExamQuest.FileName & ":1" Then
                    myWindow1 = myWindow
                End If
                
                If myWindow.Caption = _ExamQuest.FileName & ":2" Then
                    myWindow2 = myWindow
                End If
            Next
            
            ' The Windows.Count check rejects a layout that has extra windows open, even when the
            ' two wanted windows exist.
            If Not IsNothing(myWindow1) And Not IsNothing(myWindow2) And _Excel.App.Windows.Count = 2 Then
                
                ' Either window may show either sheet. DirectCast throws when an active sheet is
                ' not a worksheet, and the Catch records that as a failure.
                myResult.AddResult((DirectCast(myWindow1.ActiveSheet, Excel._Worksheet).Name = "10月" _
                                    And DirectCast(myWindow2.ActiveSheet, Excel._Worksheet).Name = "11月") _
                                   Or (DirectCast(myWindow1.ActiveSheet, Excel._Worksheet).Name = "11月" _
                                       And DirectCast(myWindow2.ActiveSheet, Excel._Worksheet).Name = "10月"))
                
                ' The upper window is the one with the smaller Top. Both must share Left and
                ' Width, and the lower window must start between the upper one's bottom edge and 2
                ' points below it. For example, with Top 0 and Height 200, the other Top must be
                ' 200 to 202.
                If myWindow1.Top < myWindow2.Top Then
                    myResult.AddResult(myWindow1.Left = myWindow2.Left)
                    myResult.AddResult(myWindow1.Width = myWindow2.Width)
                    myResult.AddResult(myWindow2.Top >= myWindow1.Top + myWindow1.Height)
                    myResult.AddResult(myWindow2.Top <= myWindow1.Top + myWindow1.Height + 2)
                ElseIf myWindow2.Top < myWindow1.Top Then
                    myResult.AddResult(myWindow1.Left = myWindow2.Left)
                    myResult.AddResult(myWindow1.Width = myWindow2.Width)
                    myResult.AddResult(myWindow1.Top >= myWindow2.Top + myWindow2.Height)
                    myResult.AddResult(myWindow1.Top <= myWindow2.Top + myWindow2.Height + 2)
                Else
                    
                    ' Equal Top values mean the windows sit side by side or overlap, not stacked,
                    ' so the check fails.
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
