' Marks two tasks on the active workbook. Mark1 checks a MAX formula and its label on the first
' sheet. Mark2 looks for a picture effect in the drawing XML written out by WriteExcelXML. Each
' check goes into a clsResult whose IsRight is returned, and exceptions record False.
Imports System.Xml
Imports Microsoft.Office.Interop

Public Class Q1_19
    Inherits clsExcelQuest
    Protected Overrides Function Mark1() As Boolean
        Dim result As New clsResult()
        Try
            Dim ws As Excel._Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)

            result.AddResult(CStr(ws.Range("G4").Formula) = "=MAX(D4:D34)")
            result.AddResult(CStr(ws.Range("G3").Formula) = "")
            result.AddResult(CStr(ws.Range("G5").Formula) = "")
            result.AddResult(CStr(ws.Range("F4").Text) = "最高販売数")
            result.AddResult(CStr(ws.Range("H4").Formula) = "")

        Catch ex As Exception

            '例外があればFalse
            result.AddResult(False)
        End Try

        Return result.IsRight
    End Function

    Protected Overrides Function Mark2() As Boolean

        Dim result As New clsResult()
        ' Declared outside the Try so the Finally block can pass it to DeleteExcelXML, even while
        ' it is still empty.
        Dim expath As String = ""

        Try
            Dim xm As New XmlDocument()
            Dim ns As XmlNamespaceManager = New XmlNamespaceManager(xm.NameTable)
            clsXml.AddNamespace(ns)

            expath = WriteExcelXML(_Excel.App)
            ' An empty path returns False at once, though the Finally block still runs.
            If expath.Length <= 0 Then
                Return False
            End If

            ' A missing drawing1.xml throws, and the catch records that as False.
            xm.LoadXml(My.Computer.FileSystem.ReadAllText(IO.Path.Combine(expath, "xl\drawings\drawing1.xml")))
            'DARのアートがあるか？
            Dim isEffectFound As Boolean = False
            Dim layer As XmlNode

            For Each Node As XmlNode In xm.SelectNodes("//xdr:pic", ns)
                ' Only pictures whose blip carries an a14 image layer are examined. A picture
                ' qualifies when that layer has both a saturation effect with sat 200000 and a
                ' colour temperature effect with colorTemp 5300, and the first match ends the
                ' search.
                layer = Node.SelectSingleNode("./xdr:blipFill/a:blip/a:extLst/a:ext/a14:imgProps/a14:imgLayer", ns)
                If Not IsNothing(layer) Then
                    Dim saturation As XmlNode = layer.SelectSingleNode("./a14:imgEffect/a14:saturation[@sat='200000']", ns)
                    Dim colorTemperature As XmlNode = layer.SelectSingleNode("./a14:imgEffect/a14:colorTemperature[@colorTemp='5300']", ns)
                    If Not IsNothing(colorTemperature) And Not IsNothing(saturation) Then
                        isEffectFound = True
                        Exit For
                    End If
                End If
            Next
            result.AddResult(isEffectFound)

        Catch Ex As Exception
            result.AddResult(False)

        Finally
            DeleteExcelXML(expath)
        End Try

        Return result.IsRight

    End Function
End Class
