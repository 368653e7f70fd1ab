' Grades a comments exercise on the first sheet. The comment indicator mode is an application-wide
' Excel setting, so AfterOpen saves it and forces indicator-only, and BeforeClose restores the
' saved value. Mark2 passes only if the mode was changed to show comments together with
' indicators. Mark1 reads the comment in A28, and Mark3 compares displayed cell text.
Imports Microsoft.VisualBasic
Imports System
Imports Microsoft.Office.Interop
Imports MOS2010.clsOfficeQuest

Public Class Q5_08 : Inherits clsExcelQuest
    ''' <summary>
    ''' Holds the application's comment display mode from before AfterOpen, so BeforeClose can
    ''' restore it.
    ''' </summary>
    Private _TmpDisplayCommentIndicator As Microsoft.Office.Interop.Excel.XlCommentDisplayMode

    Public Overrides Sub AfterOpen()
        _TmpDisplayCommentIndicator = _Excel.App.DisplayCommentIndicator
        _Excel.App.DisplayCommentIndicator = Microsoft.Office.Interop.Excel.XlCommentDisplayMode.xlCommentIndicatorOnly
        MyBase.AfterOpen()
    End Sub

    Public Overrides Sub BeforeClose()
        _Excel.App.DisplayCommentIndicator = _TmpDisplayCommentIndicator
        MyBase.BeforeClose()
    End Sub

    '①
    Protected Overrides Function Mark1() As Boolean
        Dim oRes As New clsResult()

        Try
            Dim objWs As Excel.Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)

            ' A28に挿入したコメントの内容
            oRes.AddResult(_CompComment(objWs.Range("A28").Comment.Text(, , ), "納品希望日は、注文日から5日後以降にしてください。"))

            ' コメントの先頭に作成者名と「:」が表示されている
            oRes.AddResult(BeginWith(objWs.Range("A28").Comment.Text(, , ).Trim, objWs.Range("A28").Comment.Author & ":"))

        Catch ex As Exception
            oRes.AddResult(False)
        End Try

        Return oRes.IsRight
    End Function
    '②
    Protected Overrides Function Mark2() As Boolean
        Dim oRes As New clsResult()

        Try
            '納品予定日に表示させた [コメントインジケーター] が確認できる
            oRes.AddResult(_Excel.App.DisplayCommentIndicator = Microsoft.Office.Interop.Excel.XlCommentDisplayMode.xlCommentAndIndicator)
        Catch ex As Exception
            oRes.AddResult(False)
        End Try

        Return oRes.IsRight

    End Function

    Protected Overrides Function Mark3() As Boolean
        Dim oRes As New clsResult()

        Try
            Dim objWs As Excel.Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)

            ' Upper bounds 4 and 1 give five rows by two columns of expected values.
            Dim strDatas(,) As String = New String(4, 1) { _
            {"電子レンジAD", "レンジ"}, _
            {"電子レンジHJ", "レンジ"}, _
            {"電子レンジZY", "レンジ"}, _
            {"オーブンレンジAR", "レンジ"}, _
            {"オーブンレンジRR", "レンジ"}}
            For i As Integer = 0 To strDatas.GetLength(0) - 1
                For j As Integer = 0 To strDatas.GetLength(1) - 1
                    ' The indices map to H9:I13. For example, i = 3 and j = 0 read Cells(12, 8),
                    ' which is H12 and must show オーブンレンジAR. Text is the displayed string, so cell
                    ' formatting affects the result.
                    oRes.AddResult(CStr(objWs.Cells(i + 9, j + 8).Text) = strDatas(i, j))
                Next
            Next
        Catch ex As Exception
            oRes.AddResult(False)
        End Try

        Return oRes.IsRight

    End Function

    ''' <summary>
    ''' Only the first ASCII colon splits the author from the message, and text without a colon is
    ''' compared whole. Both sides are trimmed, so "Name: message " matches "message".
    ''' </summary>
    Private Shared Function _CompComment(ByVal object1 As String, ByVal object2 As String) As Boolean
        Dim idx As Integer = object1.IndexOf(":")
        If idx < 0 Then
            Return object1.Trim = object2.Trim
        Else
            Return object1.Substring(idx + 1).Trim = object2.Trim
        End If
    End Function
End Class
