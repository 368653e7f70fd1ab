''' <summary>
''' The checks of one mark. The mark is right only when at least one check was recorded and
''' every check is right.
''' </summary>
Public Class clsResult

#Region "プロパティ & フィールド"

    Private ReadOnly _Results As New List(Of Boolean)

    ''' <summary>True when at least one check was added and all are True.</summary>
    Public ReadOnly Property IsRight() As Boolean
        Get
            Return _Results.Count > 0 AndAlso Not _Results.Contains(False)
        End Get
    End Property

#End Region

    ''' <summary>Records one check.</summary>
    Public Sub AddResult(ByVal value As Boolean)
        _Results.Add(value)
    End Sub

End Class
