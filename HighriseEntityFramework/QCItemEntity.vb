''' <summary>
''' Carries one item record with no behavior, and also carries list fields (QCList_Id, QCL_Name,
''' QCL_Desc), so a single instance can hold an item together with its list's data.
''' </summary>
Public Class QCItemEntity
    Public Property QCItem_Id As Integer
    Public Property QCI_Name As String
    Public Property QCI_Desc As String
    Public Property QCI_Doc_Id As String
    Public Property QCI_Class_Id As Integer
    Public Property QCICat1_Id As Integer
    Public Property QCICat2_Id As Integer
    Public Property QCICat3_Id As Integer
    Public Property Status As Integer
    Public Property QCList_Id As Integer
    Public Property QCL_Name As String
    Public Property QCL_Desc As String
End Class
