''' <summary>
''' Pairs a QCItemEntity list with RecordCount; the list field stays Nothing until assigned, and
''' RecordCount is set separately from its Count.
''' </summary>
Public Class QcItemList
    Public lstQcItemList As List(Of QCItemEntity)
    Public Property RecordCount As Integer
End Class
