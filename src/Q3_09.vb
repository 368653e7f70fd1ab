' Grades a chart in the active workbook. Mark1 saves the workbook as XML through WriteExcelXML,
' reads the first chart part and looks for a title with the expected text, automatic layout and no
' overlay. Mark2 inspects the chart sheet by name through the Excel object model.
Imports Microsoft.Office.Interop
Imports System.Xml

Public Class Q3_09
    Inherits clsExcelQuest

    Protected Overrides Function Mark1() As Boolean
        Dim r As New clsResult
        Dim s As String = ""
        Try
            Dim xmldoc As New System.Xml.XmlDocument
            Dim ns As XmlNamespaceManager = New XmlNamespaceManager(xmldoc.NameTable)

            ' The prefixes c and a used in the XPath queries must be mapped in ns before any query
            ' runs, or selection throws.
            clsXml.AddNamespace(ns)

            s = WriteExcelXML(_Excel.App)
            ' An empty path returns False at once, and the Finally block still calls
            ' DeleteExcelXML.
            If s.Length <= 0 Then Return False
            xmldoc.LoadXml(My.Computer.FileSystem.ReadAllText(IO.Path.Combine(s, "xl\charts\chart1.xml")))
            Dim bRes As Boolean = False
            ' Every title element is tried, chart and axis titles alike, and the first one that
            ' passes all three checks ends the loop. A title without one of the queried children
            ' yields Nothing, throws on access and fails the whole step.
            For Each objNode As Xml.XmlNode In xmldoc.SelectNodes("//c:title", ns)
                Dim rr As New clsResult
                Dim tagTx As XmlNode = objNode.SelectSingleNode("./c:tx/c:rich/a:p/a:r/a:t", ns)
                Dim tagLayout As XmlNode = objNode.SelectSingleNode("./c:layout", ns)
                Dim tagOverlay As XmlNode = objNode.SelectSingleNode("./c:overlay", ns)

                rr.AddResult(tagTx.InnerText = "年間気温")
                rr.AddResult(tagLayout.ChildNodes.Count = 0)
                rr.AddResult(tagOverlay.Attributes("val").Value = "0")

                If rr.IsRight Then
                    bRes = True
                    Exit For
                End If

            Next
            r.AddResult(bRes)
        Catch ex As Exception
            r.AddResult(False)
        Finally
            DeleteExcelXML(s)
        End Try

        Return r.IsRight
    End Function

    Protected Overrides Function Mark2() As Boolean
        Dim r As New clsResult
        Try
            ' The sheet is cast to a chart sheet, so a worksheet with this name throws and records
            ' False.
            With CType(_Excel.App.ActiveWorkbook.Sheets("比較グラフ"), Excel._Chart)
                r.AddResult(.HasTitle)
                r.AddResult(Not .HasDataTable)
                r.AddResult(.HasLegend)
                r.AddResult(.Legend.IncludeInLayout)
                r.AddResult(.Legend.Position = Excel.XlLegendPosition.xlLegendPositionTop)
                r.AddResult(.PlotArea.Position = Excel.XlChartElementPosition.xlChartElementPositionAutomatic)
            End With
        Catch ex As Exception
            r.AddResult(False)
        End Try
        Return r.IsRight
    End Function

End Class
