' Checks Excel application settings and window layout rather than cell contents. AfterLoad saves
' the current AutoRecover interval and enabled flag, then presets the interval to 10. BeforeClose
' writes both saved values back. Between those two calls, Mark1 expects AutoRecover enabled at a
' 5-minute interval, and Mark2 expects two side-by-side windows on the exam file showing 1Q and
' 2Q.
Imports Microsoft.Office.Interop
Imports System.Windows.Forms

Public Class Q1_12
    Inherits clsExcelQuest

    ''' <summary>
    ''' Filled only in AfterLoad, so BeforeClose relies on AfterLoad having run first; otherwise it
    ''' restores 0 and False.
    ''' </summary>
    Private _TmpAutoRecoverTime As Integer
    Private _TmpAutoRecoverEnabled As Boolean

    Public Sub New()
    End Sub

    Public Overrides Sub AfterLoad()
        _TmpAutoRecoverTime = _Excel.App.AutoRecover.Time
        _TmpAutoRecoverEnabled = _Excel.App.AutoRecover.Enabled
        ' Starting from 10 means Mark1 passes only if the interval is changed to 5.
        _Excel.App.AutoRecover.Time = 10
        MyBase.AfterLoad()
    End Sub

    Public Overrides Sub BeforeClose()
        _Excel.App.AutoRecover.Time = _TmpAutoRecoverTime
        _Excel.App.AutoRecover.Enabled = _TmpAutoRecoverEnabled
        MyBase.BeforeClose()
    End Sub

    Protected Overrides Function Mark1() As Boolean
        Dim objResult As New clsResult
        Try
            objResult.AddResult(_Excel.App.AutoRecover.Enabled)
            objResult.AddResult(_Excel.App.AutoRecover.Time = 5)

        Catch ex As Exception
            objResult.AddResult(False)
        End Try

        Return objResult.IsRight
    End Function

    Protected Overrides Function Mark2() As Boolean
        Dim objResult As New clsResult
        Try
            Dim w1 As Excel.Window = Nothing
            Dim w2 As Excel.Window = Nothing

            For Each objWin As Excel.Window In _Excel.App.Windows
                ' Windows opened on the same workbook are captioned with the file name plus ":1",
                ' ":2" and so on, which is how the two views are found.
                If CStr(objWin.Caption) = _ExamQuest.FileName & ":1" Then
                    w1 = objWin
                End If
                If CStr(objWin.Caption) = _ExamQuest.FileName & ":2" Then
                    w2 = objWin
                End If
            Next

            If Not IsNothing(w1) And Not IsNothing(w2) And _Excel.App.Windows.Count = 2 Then
                objResult.AddResult((CType(w1.ActiveSheet, Excel._Worksheet).Name = "1Q" And CType(w2.ActiveSheet, Excel._Worksheet).Name = "2Q") Or _
                                    (CType(w1.ActiveSheet, Excel._Worksheet).Name = "2Q" And CType(w2.ActiveSheet, Excel._Worksheet).Name = "1Q"))

                ' The window further left is the reference. The other window must share its Top
                ' and Height and start at most 2 points past its right edge; for example, Left 0
                ' and Width 400 require the other Left to be 400 to 402.
                If w1.Left < w2.Left Then
                    objResult.AddResult(w1.Top = w2.Top)
                    objResult.AddResult(w1.Height = w2.Height)
                    objResult.AddResult(w2.Left >= w1.Left + w1.Width)
                    objResult.AddResult(w2.Left <= w1.Left + w1.Width + 2)
                ElseIf w2.Left < w1.Left Then
                    objResult.AddResult(w1.Top = w2.Top)
                    objResult.AddResult(w1.Height = w2.Height)
                    objResult.AddResult(w1.Left >= w2.Left + w2.Width)
                    objResult.AddResult(w1.Left <= w2.Left + w2.Width + 2)
                Else
                    objResult.AddResult(False)
                End If
            Else
                objResult.AddResult(False)
            End If

        Catch ex As Exception
            objResult.AddResult(False)
        End Try

        Return objResult.IsRight
    End Function

End Class
