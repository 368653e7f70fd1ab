' Marks a clip-art task with three requirements: the picture search box must hold a given term,
' the second shape on the first sheet must sit within cell G1, and some picture must carry a
' pastels-smooth artistic effect. AfterOpen and BeforeClose bracket the session by hiding the Clip
' Art command bar and swapping the stored search string out and back. Mark2 inspects the drawing
' markup of an XML copy of the workbook, and that copy is deleted afterwards.
Imports System.Xml
Imports Excel = Microsoft.Office.Interop.Excel

Public Class Q5_01
    Inherits clsExcelQuest

    ''' <summary>
    ''' Holds the user's search string between AfterOpen and BeforeClose so that it can be put back
    ''' after the task.
    ''' </summary>
    Private _TmpClipSearchString As String

    Public Overrides Sub AfterOpen()
        _Excel.App.CommandBars.Item("Clip Art").Visible = False
        ' The old string is saved before it is cleared, so the value checked in Mark1 can only
        ' come from a search made during the task.
        _TmpClipSearchString = clsOfficeQuest.GetClipSearchString()
        clsOfficeQuest.SetClipSearchString("")
        MyBase.AfterOpen()
    End Sub

    Public Overrides Sub BeforeClose()
        _Excel.App.CommandBars.Item("Clip Art").Visible = False
        clsOfficeQuest.SetClipSearchString(_TmpClipSearchString)
        MyBase.BeforeClose()
    End Sub

    Public Overrides Sub AfterClose()
        _Excel.CloseOffice()
        MyBase.AfterClose()
    End Sub

    Protected Overrides Function Mark1() As Boolean
        Dim Result As New clsResult
        Try
            Dim w As Excel._Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)

            Dim ClipSearchString As String = clsOfficeQuest.GetClipSearchString()
            ' The term is compared through CompStr rather than with =, so CompStr's matching rules
            ' apply.
            Result.AddResult(clsOfficeQuest.CompStr(ClipSearchString, "葉"))

            'Margin by Image
            Dim TopMargin As Double = 6.75
            Dim LeftMargin As Double = 6.75
            Dim BottomMargin As Double = 6.75
            Dim RightMargin As Double = 6.75

            ' Shapes.Item(2) is positional, so a different insertion order or an extra shape makes
            ' the checks judge a different shape.
            Dim s As Excel.Shape = w.Shapes.Item(2)
            ' The top edge must be at or below G1's top. Left, bottom and right are each allowed
            ' 6.75 points of overhang, so a picture whose Left is 6 points left of G1 still
            ' passes.
            Result.AddResult(s.Top >= CDbl(w.Range("G1").Top))
            Result.AddResult(s.Left >= CDbl(w.Range("G1").Left) - LeftMargin)
            Result.AddResult(s.Top + s.Height <= CDbl(w.Range("G1").Top) + CDbl(w.Range("G1").Height) + BottomMargin)
            Result.AddResult(s.Left + s.Width <= CDbl(w.Range("G1").Left) + CDbl(w.Range("G1").Width) + RightMargin)
        Catch ex As Exception
            Result.AddResult(False)
        End Try
        Return Result.IsRight
    End Function

    Protected Overrides Function Mark2() As Boolean
        Dim Result As New clsResult
        Dim FilePath As String = ""
        Try
            Dim FoundEffect As Boolean = False
            Try
                Dim doc As New XmlDocument
                Dim nsmanager As XmlNamespaceManager = New XmlNamespaceManager(doc.NameTable)
                clsXml.AddNamespace(nsmanager)
                FilePath = WriteExcelXML(_Excel.App)
                ' An empty path means no XML copy exists; the Finally block still runs on this
                ' early return.
                If FilePath.Length <= 0 Then Return False
                doc.LoadXml(My.Computer.FileSystem.ReadAllText(System.IO.Path.Combine(FilePath, "xl\drawings\drawing1.xml")))
                Dim r As XmlNode
                Dim node As XmlNode
                For Each node In doc.SelectNodes("//xdr:pic", nsmanager)
                    ' Only picture elements are searched, and the first one holding the effect
                    ' element ends the loop.
                    r = node.SelectSingleNode("./xdr:blipFill/a:blip/a:extLst/a:ext/a14:imgProps/a14:imgLayer/a14:imgEffect/a14:artisticPastelsSmooth", nsmanager)
                    If Not IsNothing(r) Then
                        FoundEffect = True
                        Exit For
                    End If
                Next
                Result.AddResult(FoundEffect)
            Catch ex As Exception
                Result.AddResult(False)
            End Try
        Finally
            ' Deletes the written copy whether the checks passed, failed or threw.
            DeleteExcelXML(FilePath)
        End Try
        Return Result.IsRight
    End Function
End Class
