''' <summary>XML helpers for reading the parts of an unpacked workbook.</summary>
Public Class clsXml

    ''' <summary>Registers every prefix of clsMos.XmlNamespaceList for XPath queries.</summary>
    Public Shared Sub AddNamespace(ByVal nsmgr As System.Xml.XmlNamespaceManager)
        For Each pair As String() In clsMos.XmlNamespaceList
            nsmgr.AddNamespace(pair(0), pair(1))
        Next
    End Sub

End Class
