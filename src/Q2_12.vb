' Grades the chart on the first worksheet: Mark1 reads the first shape's size through Excel
' automation, while Mark2 has WriteExcelXML unpack the workbook to a folder, inspects the
' value-axis title in the chart XML, and passes that folder to DeleteExcelXML in its Finally
' block.
Imports Microsoft.Office.Interop
Imports System.Xml
Imports System.IO
Public Class Q2_12
    Inherits clsExcelQuest

    ' グラフは横幅12cm高さ6cmの指定幅になっていますか


    Protected Overrides Function Mark1() As Boolean
        Dim result As New clsResult()
        Try
            Dim sheet As Excel._Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)
            Dim sh As Excel.Shape = sheet.Shapes.Item(1)
            ' 12 cm is 12 / 2.54 × 72 ≈ 340.157 points and 6 cm ≈ 170.079 points, so each pair of
            ' bounds brackets one value within a hundredth of a point; the chart is taken to be
            ' the sheet's first shape.
            result.AddResult(sh.Width >= 340.15)
            result.AddResult(sh.Width <= 340.16)
            result.AddResult(sh.Height >= 170.07)
            result.AddResult(sh.Height <= 170.08)
        Catch ex As Exception
            result.AddResult(False)
        End Try
        Return result.IsRight
    End Function

    ' 縦(値)軸ラベルが指定した状態になっている
    '値軸の単位の件
    Protected Overrides Function Mark2() As Boolean
        Dim result As New clsResult()
        Dim zipFolder As String = ""
        Try
            Dim ns As XmlNamespaceManager
            Dim xml As XmlDocument
            xml = New XmlDocument()
            ns = New XmlNamespaceManager(xml.NameTable)
            clsXml.AddNamespace(ns)

            'ファイルを拡張子xlsxに変えてDLLで解凍する
            zipFolder = WriteExcelXML(_Excel.App)
            ' An empty path ends the check at once, and the Finally block below still runs on this
            ' early Return.
            If zipFolder.Length <= 0 Then Return False

            xml.LoadXml(My.Computer.FileSystem.ReadAllText(Path.Combine(zipFolder, "xl\charts\chart1.xml")))

            '縦軸の単位はXMLの中の以下のタグになるので、これをチェックする
            '<c:valAx> -> <c:title> -> <c:tx> ->rich
            '	<a:p> -> <a:r> -> <a:rPr lang="ja-JP" altLang="en-US"/> <a:t>千円</a:t>
            '	<a:lstStyle />
            '	<a:bodyPr />
            Dim isNodeExists = False
            ' Each axis title gets a fresh clsResult, and the loop stops at the first rich text
            ' holding the ja-JP run reading 千円 plus lstStyle and bodyPr elements; only chart1.xml
            ' is read, and with no matching title the flag stays False.
            For Each rich As XmlNode In xml.SelectNodes("//c:valAx/c:title/c:tx/c:rich", ns)
                Dim result2 As New clsResult()
                Dim rPr As XmlNode = rich.SelectSingleNode("./a:p/a:r/a:rPr[@lang='ja-JP'][@altLang='en-US']", ns)
                Dim t As XmlNode = rich.SelectSingleNode("./a:p/a:r/a:t[text()='千円']", ns)
                Dim listStyle As XmlNode = rich.SelectSingleNode("./a:lstStyle", ns)
                Dim bodyPr As XmlNode = rich.SelectSingleNode("./a:bodyPr", ns)
                result2.AddResult(Not IsNothing(rPr))
                result2.AddResult(Not IsNothing(t))
                result2.AddResult(Not IsNothing(listStyle))
                result2.AddResult(Not IsNothing(bodyPr))
                If result2.IsRight Then
                    isNodeExists = True
                    Exit For
                End If
            Next
            result.AddResult(isNodeExists)

        Catch ex As Exception
            result.AddResult(False)
        Finally
            DeleteExcelXML(zipFolder)
        End Try
        Return result.IsRight
    End Function
End Class
