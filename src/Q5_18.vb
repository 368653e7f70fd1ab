' Grades hyperlink screen tips on a yearly sheet and a text export of the workbook. AfterClose
' additionally calls _Excel.CloseOffice before the base AfterClose runs. Each mark returns the
' IsRight value of its clsResult, with any exception recorded as a failure.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop


Public Class Q5_18
    Inherits clsExcelQuest
    Public Overrides Sub AfterClose()
        _Excel.CloseOffice()
        MyBase.AfterClose()
    End Sub

    Protected Overrides Function Mark1() As Boolean
        Dim result As New clsResult
        Try
            Dim sheet1 As Excel._Worksheet = Nothing
            Dim tempSheet As Excel._Worksheet

            ' The sheet is accepted under either of two names; the first match in tab order is
            ' used, and no match scores a failure.
            For Each tempSheet In _Excel.App.ActiveWorkbook.Sheets
                If tempSheet.Name = "年間" Or tempSheet.Name = "年間売上" Then
                    sheet1 = tempSheet
                    Exit For
                End If
            Next

            If Not IsNothing(sheet1) Then
                result.AddResult(sheet1.Range("D3").Text = "1～3月号")
                result.AddResult(CompStr(sheet1.Range("D3").Hyperlinks(1).ScreenTip, "クリックでシート切り替え"))
                ' E3:G3 must hold a hyperlink with no screen tip; if it has no hyperlink, indexing
                ' Hyperlinks(1) throws and the catch scores a failure.
                result.AddResult(IsNothing(sheet1.Range("E3:G3").Hyperlinks(1).ScreenTip))
            Else
                result.AddResult(False)
            End If

        Catch ex As Exception
            result.AddResult(False)
        End Try

        Return result.IsRight

    End Function

    Protected Overrides Function Mark2() As Boolean
        Dim result As New clsResult
        Try
            '。Microsoft Excelがオフィス共有フォルダに「年間売上」というテキストで名前を付けて保存されている
            'ファイルサイズが2,700byteを超えた位置に、2,800byteに満たない位置にある
            Dim fileInfo As IO.FileInfo
            fileInfo = My.Computer.FileSystem.GetFileInfo(IO.Path.Combine(Me.StudyCurrentFolderPath, "年間売上.txt"))
            result.AddResult(fileInfo.Exists)
            ' The size is read only once the file has been found; the bounds are exclusive, so
            ' 2750 bytes passes while 2700 or 2800 fails.
            If result.IsRight Then
                Dim size As Long = fileInfo.Length
                result.AddResult(size > 2700 And size < 2800)
            End If
        Catch ex As Exception
            result.AddResult(False)
        End Try
        Return result.IsRight

    End Function

End Class
