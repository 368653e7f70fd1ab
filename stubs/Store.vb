' Stand-in for Excel's object model: no Excel runs here. This file holds the in-memory store
' behind the stand-in's objects (property bags and A1 addresses); nothing is parsed from files.
Namespace Microsoft.Office.Interop.Excel

    ''' <summary>What was set on one object, read back with Excel's default when unset.</summary>
    Friend Class Bag
        Friend ReadOnly D As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Friend Function GetP(key As String, def As Object) As Object
            Dim v As Object = Nothing
            If D.TryGetValue(key, v) Then Return v
            Return def
        End Function
        Friend Sub SetP(key As String, v As Object)
            D(key) = v
        End Sub
        Friend Function Link(Optional prefix As String = "") As Link
            Return New Link(AddressOf GetP, AddressOf SetP, prefix)
        End Function
        Friend Function Clone() As Bag
            Dim b As New Bag
            For Each kv In D
                b.D(kv.Key) = kv.Value
            Next
            Return b
        End Function
    End Class

    ''' <summary>Reads and writes one object's properties through its owner's store.</summary>
    Friend Class Link
        Friend ReadOnly GetF As Func(Of String, Object, Object)
        Friend ReadOnly SetF As Action(Of String, Object)
        Friend ReadOnly Prefix As String
        Friend Sub New(g As Func(Of String, Object, Object), s As Action(Of String, Object), prefix As String)
            GetF = g
            SetF = s
            Me.Prefix = prefix
        End Sub
        Friend Function G(name As String, def As Object) As Object
            Return GetF(Prefix & name, def)
        End Function
        Friend Sub S(name As String, v As Object)
            SetF(Prefix & name, v)
        End Sub
        Friend Function Child(prefix As String) As Link
            Return New Link(GetF, SetF, Me.Prefix & prefix)
        End Function
    End Class

    ''' <summary>A1 addresses: areas are {row1, col1, row2, col2}.</summary>
    Friend Module A1
        Friend Const MaxRow As Integer = 1048576
        Friend Const MaxCol As Integer = 16384

        ''' <summary>
        ''' Only A1-style addresses are read. A defined name is not looked up but read as column
        ''' letters and row digits. A row or column past the sheet's limits is kept, where Excel
        ''' would raise an error.
        ''' </summary>
        Friend Function Parse(address As String) As List(Of Integer())
            Dim list As New List(Of Integer())
            For Each part As String In address.Replace("$", "").ToUpperInvariant().Split(","c)
                Dim ends = part.Trim().Split(":"c)
                Dim a = ParseEnd(ends(0))
                Dim b = ParseEnd(ends(ends.Length - 1))
                Dim r1 = a(0), c1 = a(1), r2 = b(0), c2 = b(1)
                If r1 = 0 Then r1 = 1 : r2 = MaxRow
                If c1 = 0 Then c1 = 1 : c2 = MaxCol
                list.Add(New Integer() {Math.Min(r1, r2), Math.Min(c1, c2), Math.Max(r1, r2), Math.Max(c1, c2)})
            Next
            Return list
        End Function

        Private Function ParseEnd(s As String) As Integer()
            Dim col As Integer = 0, i As Integer = 0
            While i < s.Length AndAlso Char.IsLetter(s(i))
                col = col * 26 + (AscW(s(i)) - 64)
                i += 1
            End While
            Dim row As Integer = 0
            If i < s.Length Then row = Integer.Parse(s.Substring(i))
            ' An empty address part raises ArgumentException here, not the COMException that Excel
            ' raises for a bad address.
            If s.Length = 0 Then Throw New ArgumentException("address")
            Return New Integer() {row, col}
        End Function

        Friend Function ColName(c As Integer) As String
            Dim s As String = ""
            While c > 0
                s = ChrW(65 + (c - 1) Mod 26) & s
                c = (c - 1) \ 26
            End While
            Return s
        End Function

        Friend Function Format(a As Integer(), Optional absRow As Boolean = True, Optional absCol As Boolean = True) As String
            Dim cr = If(absRow, "$", ""), cc = If(absCol, "$", "")
            If a(0) = 1 AndAlso a(2) = MaxRow Then Return cc & ColName(a(1)) & ":" & cc & ColName(a(3))
            If a(1) = 1 AndAlso a(3) = MaxCol Then Return cr & a(0) & ":" & cr & a(2)
            Dim s = cc & ColName(a(1)) & cr & a(0)
            If a(0) <> a(2) OrElse a(1) <> a(3) Then s &= ":" & cc & ColName(a(3)) & cr & a(2)
            Return s
        End Function

        Friend Function Intersects(a As Integer(), b As Integer()) As Boolean
            Return a(0) <= b(2) AndAlso b(0) <= a(2) AndAlso a(1) <= b(3) AndAlso b(1) <= a(3)
        End Function
    End Module

End Namespace
