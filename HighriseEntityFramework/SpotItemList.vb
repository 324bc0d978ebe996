''' <summary>
''' Pairs a list of SpotItemEntity with a RecordCount; the list field starts as Nothing, and
''' RecordCount is never derived from the list's Count, so the two can differ.
''' </summary>
Public Class SpotItemList
    Public lstSpotItemList As List(Of SpotItemEntity)

    Private _RecordCount As Integer
    Public Property RecordCount() As Integer
        Get
            Return _RecordCount
        End Get
        Set(ByVal value As Integer)
            _RecordCount = value
        End Set
    End Property

End Class
