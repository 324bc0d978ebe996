' Fetches material and labour purchase-control data from DataAccessLayer.PurchaseControlDL. In its
' four read methods it reshapes the first returned table by adding empty columns, and for material
' results it also renames Inspection_Lead_Time to Lead_Time. Material results gain an Int32
' Labour_No column, while labour results gain Material_No, the stock-limit columns and Store_Type.
' The other methods forward their arguments unchanged, and each call creates its own
' PurchaseControlDL, so no state is shared.
Imports DataAccessLayer

Public Class PurchaseControlBL
    Public Function GetStoreType() As DataTable
        Dim objPurchaseControlDL As New PurchaseControlDL
        Return objPurchaseControlDL.GetStoreType
    End Function
    Public Function GetMaterialPurchaseControl(ByVal ProjNo As String, ByVal intMaterialNo As Integer, ByVal intpageindex As Integer, ByVal intpagesize As Integer) As DataSet
        Dim objPurchaseControlDL As New PurchaseControlDL
        Dim ds As DataSet
        ds = objPurchaseControlDL.GetMaterialPurchaseControl(ProjNo, intMaterialNo, intpageindex, intpagesize)
        ' Needs the data layer to return at least one table, since Tables(0) throws on an empty
        ' DataSet. If a Labour_No column already exists, Add throws DuplicateNameException. Every
        ' existing row holds DBNull in the new column.
        ds.Tables(0).Columns.Add(New DataColumn("Labour_No", Type.GetType("System.Int32")))
        ' Renaming keeps the column's data. If Inspection_Lead_Time is missing, Columns returns
        ' Nothing and setting ColumnName throws NullReferenceException.
        ds.Tables(0).Columns("Inspection_Lead_Time").ColumnName = "Lead_Time"
        ' AcceptChanges sets every row to Unchanged, so the returned set reports no pending row
        ' edits to later GetChanges or adapter updates.
        ds.AcceptChanges()
        Return ds
    End Function
    Public Function GetMaterialGroupPurchaseControl(ByVal ProjNo As String, ByVal Tree_Id As String, ByVal intpageindex As Integer, ByVal intpagesize As Integer, ByVal GUID As Integer) As DataSet
        Dim objPurchaseControlDL As New PurchaseControlDL
        Dim ds As DataSet
        ds = objPurchaseControlDL.GetMaterialGroupPurchaseControl(ProjNo, Tree_Id, intpageindex, intpagesize, GUID)
        ds.Tables(0).Columns.Add(New DataColumn("Labour_No", Type.GetType("System.Int32")))
        ds.Tables(0).Columns("Inspection_Lead_Time").ColumnName = "Lead_Time"
        ds.AcceptChanges()
        Return ds
    End Function
    Public Function GetLabourPurchaseControl(ByVal ProjNo As String, ByVal intLabourNo As Integer, ByVal intpageindex As Integer, ByVal intpagesize As Integer) As DataSet
        Dim objPurchaseControlDL As New PurchaseControlDL
        Dim ds As DataSet
        ds = objPurchaseControlDL.GetLabourPurchaseControl(ProjNo, intLabourNo, intpageindex, intpagesize)
        ' Adds placeholder columns that are Int32 except Store_Type, which is String; existing
        ' rows get DBNull in all six, and a name that is already present makes Add throw.
        ds.Tables(0).Columns.Add(New DataColumn("Material_No", Type.GetType("System.Int32")))
        ds.Tables(0).Columns.Add(New DataColumn("Max_IssueQty", Type.GetType("System.Int32")))
        ds.Tables(0).Columns.Add(New DataColumn("Max_Stock", Type.GetType("System.Int32")))
        ds.Tables(0).Columns.Add(New DataColumn("Safety_Stock", Type.GetType("System.Int32")))
        ds.Tables(0).Columns.Add(New DataColumn("Reorder_Stock", Type.GetType("System.Int32")))
        ds.Tables(0).Columns.Add(New DataColumn("Store_Type", Type.GetType("System.String")))
        ds.AcceptChanges()
        Return ds
    End Function
    Public Function GetLabourGroupPurchaseControl(ByVal ProjNo As String, ByVal Tree_Id As String, ByVal intpageindex As Integer, ByVal intpagesize As Integer, ByVal GUID As Integer) As DataSet
        Dim objPurchaseControlDL As New PurchaseControlDL
        Dim ds As DataSet
        ds = objPurchaseControlDL.GetLabourGroupPurchaseControl(ProjNo, Tree_Id, intpageindex, intpagesize, GUID)
        ds.Tables(0).Columns.Add(New DataColumn("Material_No", Type.GetType("System.Int32")))
        ds.Tables(0).Columns.Add(New DataColumn("Max_IssueQty", Type.GetType("System.Int32")))
        ds.Tables(0).Columns.Add(New DataColumn("Max_Stock", Type.GetType("System.Int32")))
        ds.Tables(0).Columns.Add(New DataColumn("Safety_Stock", Type.GetType("System.Int32")))
        ds.Tables(0).Columns.Add(New DataColumn("Reorder_Stock", Type.GetType("System.Int32")))
        ds.Tables(0).Columns.Add(New DataColumn("Store_Type", Type.GetType("System.String")))
        ds.AcceptChanges()
        Return ds
    End Function
    ''' <summary>
    ''' The ArrayList is forwarded without checking its element types or count, so its contents must
    ''' already match what PurchaseControlDL reads.
    ''' </summary>
    Public Function InsertUpdateLabourControl(ByVal arrList As ArrayList) As Integer
        Dim objPurchaseControlDL As New PurchaseControlDL
        Return objPurchaseControlDL.InsertUpdateLabourControl(arrList)
    End Function
    Public Function InsertUpdatePurchaseControl(ByVal arrList As ArrayList) As Integer
        Dim objPurchaseControlDL As New PurchaseControlDL
        Return objPurchaseControlDL.InsertUpdatePurchaseControl(arrList)
    End Function
    Public Function GetProjectList(ByVal LibNo As Integer, ByVal RoleId As String, ByVal UserId As String, ByVal GUID As Integer) As DataTable
        Dim objPurchaseControlDL As New PurchaseControlDL
        Return objPurchaseControlDL.GetProjectList(LibNo, RoleId, UserId, GUID)
    End Function

End Class
