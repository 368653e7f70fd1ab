' Grades three steps on the open workbook. Mark1 writes the workbook out as XML to a temporary
' folder through WriteExcelXML and loads xl\drawings\drawing1.xml. It then searches that file with
' XPath for a picture with a specific duotone recolor and a shape with a specific 3-D setup, and
' deletes the folder in Finally. Mark2 compares displayed cell text against a fixed list, and
' Mark3 checks a COUNTA formula in B33 and that its neighbours hold no formula. Each method
' gathers results into a clsResult and reports its IsRight, and any exception adds False.
Imports Microsoft.Office.Interop
Public Class Q5_23
    Inherits clsExcelQuest

    Protected Overrides Function Mark1() As Boolean
        Dim ClsResult As New clsResult
        ' Declared outside Try so that Finally can pass it to DeleteExcelXML even when an
        ' exception is thrown.
        Dim tmpFolder As String = ""
        Try
            Const SectionObject As String = "//xdr:spPr"
            Dim FlagRight As Boolean
            Dim MyDocument As New Xml.XmlDocument
            Dim NsMgr As Xml.XmlNamespaceManager
            Dim Nodes As Xml.XmlNodeList
            Dim tmpClsResult(3 - 1) As clsResult

            NsMgr = New Xml.XmlNamespaceManager(MyDocument.NameTable)
            ' Every query below uses the xdr and a prefixes, which must be registered on this
            ' manager; otherwise the XPath calls throw and the catch marks the step wrong.
            clsXml.AddNamespace(NsMgr)


            tmpFolder = clsExcelQuest.WriteExcelXML(_Excel.App)
            ' An empty path means the export produced nothing; returning here still runs the
            ' Finally block.
            If (tmpFolder.Length <= 0) Then Return False
            ' Only the first drawing part is read, so the picture and the shape must be stored in
            ' drawing1.xml.
            MyDocument.LoadXml(My.Computer.FileSystem.ReadAllText(System.IO.Path.Combine(tmpFolder, "xl\drawings\drawing1.xml")))

            '(Nautilus)オブジェクトの図形の書式設定 - 図の色の調整
            FlagRight = False
            ' The step passes if any one duotone node has all four children. The per-node
            ' clsResult is recreated for each node, so failures from an earlier node do not carry
            ' over, and the loop stops at the first match.
            Nodes = MyDocument.SelectNodes("//xdr:blipFill/a:blip/a:duotone", NsMgr)
            For Each node As Xml.XmlNode In Nodes
                tmpClsResult(0) = New clsResult
                tmpClsResult(0).AddResult(Not IsNothing(node.SelectSingleNode("./a:prstClr[@val='black']", NsMgr)))
                tmpClsResult(0).AddResult(Not IsNothing(node.SelectSingleNode("./a:schemeClr[@val='tx2']", NsMgr)))
                tmpClsResult(0).AddResult(Not IsNothing(node.SelectSingleNode("./a:schemeClr/a:tint[@val='45000']", NsMgr)))
                tmpClsResult(0).AddResult(Not IsNothing(node.SelectSingleNode("./a:schemeClr/a:satMod[@val='400000']", NsMgr)))

                If (tmpClsResult(0).IsRight) Then
                    FlagRight = True
                    Exit For
                End If
            Next
            ClsResult.AddResult(FlagRight)


            'オブジェクトの図形の書式設定 - 3Dプロパティ
            FlagRight = False
            ' Every shape-properties element is tried the same way. A single one with the
            ' orthographic camera, the three-point light from the top and the soft-round top bevel
            ' is enough.
            Nodes = MyDocument.SelectNodes(SectionObject, NsMgr)
            For Each node As Xml.XmlNode In Nodes
                tmpClsResult(1) = New clsResult
                tmpClsResult(1).AddResult(Not IsNothing(node.SelectSingleNode("./a:scene3d/a:camera[@prst='orthographicFront']", NsMgr)))
                tmpClsResult(1).AddResult(Not IsNothing(node.SelectSingleNode("./a:scene3d/a:lightRig[@rig='threePt'][@dir='t']", NsMgr)))
                tmpClsResult(1).AddResult(Not IsNothing(node.SelectSingleNode("./a:sp3d/a:bevelT[@w='152400'][@h='50800'][@prst='softRound']", NsMgr)))
                If (tmpClsResult(1).IsRight) Then
                    FlagRight = True
                    Exit For
                End If
            Next
            ClsResult.AddResult(FlagRight)

        Catch ex As Exception
            ClsResult.AddResult(False)
        Finally
            DeleteExcelXML(tmpFolder)
        End Try

        Return ClsResult.IsRight
    End Function

    Protected Overrides Function Mark2() As Boolean
        Dim ClsResult As New clsResult
        Try
            Dim Ws As Excel._Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)
            Dim Strs() As String = {"商品コード", "テント・ユーティリィティ", "10",
                "テント", "48,000", "70", "32", "3", "1008",
                "マルチテント", "10",
                "寝袋", "24,000", "30", "43", "7", "3005",
                "合繊毛布", "30",
                "毛布", "10,000", "100", "66", "30", "4003",
                "携帯用テーブル(2人用)", "40",
                "ファーニチャ", "26,000", "70"}

            For X As Integer = 0 To Strs.Length - 1 Step 1
                ' The row grows with every index while the column cycles through 1 to 8. So X = 0
                ' is checked at A3, X = 1 at B4 and X = 8 at A11. Comparisons use the shown Text,
                ' so number formatting such as "48,000" matters.
                ClsResult.AddResult(CStr(Ws.Cells(X + 3, (X Mod 8) + 1).Text) = Strs(X))
            Next
        Catch ex As Exception
            ClsResult.AddResult(False)
        End Try

        Return ClsResult.IsRight
    End Function

    Protected Overrides Function Mark3() As Boolean
        Dim ClsResult As New clsResult
        Try
            Dim Ws As Excel._Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)

            ClsResult.AddResult(CStr(Ws.Range("B33").Formula) = "=COUNTA(B4:B32)")
            ' B32, B34, A33 and C33 must not start with "=", so a formula in any neighbouring cell
            ' fails the step.
            ClsResult.AddResult(Not CStr(Ws.Range("B32").Formula).StartsWith("="))
            ClsResult.AddResult(Not CStr(Ws.Range("B34").Formula).StartsWith("="))
            ClsResult.AddResult(Not CStr(Ws.Range("A33").Formula).StartsWith("="))
            ClsResult.AddResult(Not CStr(Ws.Range("C33").Formula).StartsWith("="))
        Catch ex As Exception
            ClsResult.AddResult(False)
        End Try

        Return ClsResult.IsRight
    End Function
End Class
