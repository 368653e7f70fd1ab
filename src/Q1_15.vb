' Mark1 checks, from the workbook's saved XML, that a picture has both the diffused glow effect
' and background removal applied. Mark2 checks the six page margins of the first sheet. BeforeOpen
' calls Escape(True) on a CustomMargin object before the base open, and AfterClose calls its
' Restore after the base close, so the two hooks work as a pair.
Imports System.Xml
Imports System.Xml.XPath
Imports Microsoft.Office.Interop
Imports System.Windows.Forms

Public Class Q1_15
    Inherits clsExcelQuest

    ''' <summary>
    ''' Kept for the question's whole life, so Restore in AfterClose acts on the same object that
    ''' Escape used in BeforeOpen.
    ''' </summary>
    Private _TmpCustomMargin As New CustomMargin

    Public Overrides Sub BeforeOpen()
        _TmpCustomMargin.Escape(True)
        MyBase.BeforeOpen()
    End Sub

    Public Overrides Sub AfterClose()
        _TmpCustomMargin.Restore()
        MyBase.AfterClose()
    End Sub

    Protected Overrides Function Mark1() As Boolean
        Dim objResult As New clsResult
        Dim ExPath As String = ""

        Try
            Dim bGlow As Boolean
            Dim objConf As XmlDocument = New XmlDocument
            Dim objNSM As New XmlNamespaceManager(objConf.NameTable)
            clsXml.AddNamespace(objNSM)

            ' An empty path means nothing was written. The Finally block still calls
            ' DeleteExcelXML on the early Return below.
            ExPath = WriteExcelXML(_Excel.App)
            If ExPath.Length <= 0 Then
                Return False
            End If

            ' Only drawing1.xml is read, so a picture in any other drawing part is never examined.
            objConf.LoadXml(My.Computer.FileSystem.ReadAllText(System.IO.Path.Combine(ExPath, "xl\drawings\drawing1.xml")))

            bGlow = False
            ' A picture passes only if one image layer carries both effects, and the loop stops at
            ' the first such picture.
            For Each objNode As XmlNode In objConf.SelectNodes("//xdr:pic", objNSM)
                Dim layer As XmlNode = objNode.SelectSingleNode("./xdr:blipFill/a:blip/a:extLst/a:ext/a14:imgProps/a14:imgLayer", objNSM)
                If Not IsNothing(layer) Then
                    Dim glow As XmlNode = layer.SelectSingleNode("./a14:imgEffect/a14:artisticGlowDiffused", objNSM)
                    Dim backgroundRemoval As XmlNode = layer.SelectSingleNode("./a14:imgEffect/a14:backgroundRemoval", objNSM)
                    If Not IsNothing(glow) And Not IsNothing(backgroundRemoval) Then
                        bGlow = True
                        Exit For
                    End If
                End If
            Next

            objResult.AddResult(bGlow)
        Catch ex As Exception
            objResult.AddResult(False)
        Finally
            DeleteExcelXML(ExPath)
        End Try

        Return objResult.IsRight
    End Function

    Protected Overrides Function Mark2() As Boolean
        Dim objResult As New clsResult
        Try
            Dim ws As Excel._Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)
            ' Each margin is bounded within a 0.01-point window, so a top margin of 99.2126 points
            ' passes while 99.2 or 99.25 does not.
            objResult.AddResult(ws.PageSetup.TopMargin > 99.21)
            objResult.AddResult(ws.PageSetup.TopMargin < 99.22)
            objResult.AddResult(ws.PageSetup.LeftMargin > 85.03)
            objResult.AddResult(ws.PageSetup.LeftMargin < 85.04)
            objResult.AddResult(ws.PageSetup.RightMargin > 85.03)
            objResult.AddResult(ws.PageSetup.RightMargin < 85.04)
            objResult.AddResult(ws.PageSetup.BottomMargin > 99.21)
            objResult.AddResult(ws.PageSetup.BottomMargin < 99.22)
            objResult.AddResult(ws.PageSetup.HeaderMargin > 70.86)
            objResult.AddResult(ws.PageSetup.HeaderMargin < 70.87)
            objResult.AddResult(ws.PageSetup.FooterMargin > 70.86)
            objResult.AddResult(ws.PageSetup.FooterMargin < 70.87)
        Catch ex As Exception
            objResult.AddResult(False)
        End Try

        Return objResult.IsRight
    End Function

End Class
