Imports System.Data

Public Class SearchDL
    ''' <summary>
    ''' Built with the instance and fixed to the connection string current at that moment. Each
    ''' search opens and closes its own connection.
    ''' </summary>
    Private objSQLHelper As New SQLHelper

    Public Function GetMaterialLibrarySearchPaging(ByVal strName As String, ByVal intLibNo As Int32, ByVal intCurrentPageIndex As Int32, ByVal intPageSize As Integer) As DataSet
        Return objSQLHelper.ExecuteDataset("SP_Web_Search_GetMaterialLibrarySearchPaging", SQLHelper.Param("@Name", strName), SQLHelper.Param("@LibNo", intLibNo),
                                           SQLHelper.Param("@PageIndex", intCurrentPageIndex), SQLHelper.Param("@PageSize", intPageSize))
    End Function

    Public Function GetMaterialMasterSearchPaging(ByVal strName As String, ByVal intCurrentPageIndex As Int32, ByVal intPageSize As Integer) As DataSet
        Return objSQLHelper.ExecuteDataset("SP_Web_Search_GetMaterialMasterSearchPaging", SQLHelper.Param("@Name", strName),
                                           SQLHelper.Param("@PageIndex", intCurrentPageIndex), SQLHelper.Param("@PageSize", intPageSize))
    End Function

    ''' <summary>
    ''' Same three parameters as GetMaterialMasterSearchPaging, sent to a different procedure. The
    ''' DataSet holds every result set the procedure returns.
    ''' </summary>
    Public Function GetLabourMasterSearchPaging(ByVal strName As String, ByVal intCurrentPageIndex As Int32, ByVal intPageSize As Integer) As DataSet
        Return objSQLHelper.ExecuteDataset("SP_Web_Search_GetLabourMasterSearchPaging", SQLHelper.Param("@Name", strName),
                                           SQLHelper.Param("@PageIndex", intCurrentPageIndex), SQLHelper.Param("@PageSize", intPageSize))
    End Function

    ''' <summary>
    ''' Same four-argument pattern as GetMaterialLibrarySearchPaging: the name filter, the library
    ''' number, then the page index and page size.
    ''' </summary>
    Public Function GetLabourLibrarySearchPaging(ByVal strName As String, ByVal intLibNo As Int32, ByVal intCurrentPageIndex As Int32, ByVal intPageSize As Integer) As DataSet
        Return objSQLHelper.ExecuteDataset("SP_Web_Search_GetLabourLibrarySearchPaging", SQLHelper.Param("@Name", strName), SQLHelper.Param("@LibNo", intLibNo),
                                           SQLHelper.Param("@PageIndex", intCurrentPageIndex), SQLHelper.Param("@PageSize", intPageSize))
    End Function

    ''' <summary>
    ''' Same argument order and parameter names as the other library searches. Only the procedure
    ''' name differs.
    ''' </summary>
    Public Function GetEquipmentLibrarySearchPaging(ByVal strName As String, ByVal intLibNo As Int32, ByVal intCurrentPageIndex As Int32, ByVal intPageSize As Integer) As DataSet
        Return objSQLHelper.ExecuteDataset("SP_Web_Search_GetEquipmentLibrarySearchPaging", SQLHelper.Param("@Name", strName), SQLHelper.Param("@LibNo", intLibNo),
                                           SQLHelper.Param("@PageIndex", intCurrentPageIndex), SQLHelper.Param("@PageSize", intPageSize))
    End Function

    ''' <summary>
    ''' Unpaged variant: only the name and library number are sent. Whatever rows the procedure
    ''' selects come back in full rather than one page at a time.
    ''' </summary>
    Public Function GetEquipmentLibraryUC(ByVal strName As String, ByVal intLibNo As Int32) As DataSet
        Return objSQLHelper.ExecuteDataset("SP_Web_Search_GetEquipmentLibraryUC", SQLHelper.Param("@Name", strName), SQLHelper.Param("@LibNo", intLibNo))
    End Function

    ''' <summary>
    ''' Sends a task number and a project number alongside the name and paging values. Both ids are
    ''' Int32 and bind by name, so swapping them at the call site would compile and query the wrong
    ''' ids.
    ''' </summary>
    Public Function GetWBSTaskList(ByVal strName As String, ByVal intTaskNo As Int32, ByVal intProjNo As Int32, ByVal intCurrentPageIndex As Int32, ByVal intPageSize As Integer) As DataSet
        Return objSQLHelper.ExecuteDataset("SP_Web_Search_GetWBSTaskList", SQLHelper.Param("@Name", strName), SQLHelper.Param("@TaskNo", intTaskNo), SQLHelper.Param("@ProjNo", intProjNo),
                                           SQLHelper.Param("@PageIndex", intCurrentPageIndex), SQLHelper.Param("@PageSize", intPageSize))
    End Function

    Public Function GetWBSTaskListUC(ByVal strName As String, ByVal intTaskType As Int32, ByVal intProjNo As Int32) As DataSet
        Return objSQLHelper.ExecuteDataset("SP_Web_Search_GetWBSTaskListUC", SQLHelper.Param("@Name", strName), SQLHelper.Param("@TaskType", intTaskType), SQLHelper.Param("@ProjNo", intProjNo))
    End Function

    ''' <summary>
    ''' Returns just the first result set, or an empty DataTable when the procedure selects none.
    ''' Callers can check Rows.Count without testing for Nothing.
    ''' </summary>
    Public Function GetWBSTaskTreeIDUC(ByVal intTaskNo As Int32) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_Search_GetWBSTaskTreeIDUC", SQLHelper.Param("@TaskNo", intTaskNo))
    End Function

    ''' <summary>
    ''' Sends a library number and a task type before the paging values. All five values go on every
    ''' call, so a filter the caller does not want still reaches the procedure as whatever value was
    ''' passed.
    ''' </summary>
    Public Function GetTaskLibraryTaskList(ByVal strName As String, ByVal intLibNo As Int32, ByVal intTaskType As Int32, ByVal intCurrentPageIndex As Int32, ByVal intPageSize As Integer) As DataSet
        Return objSQLHelper.ExecuteDataset("SP_Web_Search_GetTaskLibraryTaskList", SQLHelper.Param("@Name", strName), SQLHelper.Param("@LibNo", intLibNo), SQLHelper.Param("@TaskType", intTaskType),
                                           SQLHelper.Param("@PageIndex", intCurrentPageIndex), SQLHelper.Param("@PageSize", intPageSize))
    End Function

    Public Function GetProjectist(ByVal strPojName As String, ByVal strPCUserName As String, ByVal intCurrentPageIndex As Int32, ByVal intPageSize As Integer) As DataSet
        Return objSQLHelper.ExecuteDataset("SP_Web_Search_GetProjectist", SQLHelper.Param("@ProjName", strPojName), SQLHelper.Param("@UserName", strPCUserName),
                                           SQLHelper.Param("@PageIndex", intCurrentPageIndex), SQLHelper.Param("@PageSize", intPageSize))
    End Function

    Public Function GetMaterialList(ByVal strMaterialName As String, ByVal intLibNo As Int32, ByVal intCurrentPageIndex As Int32, ByVal intPageSize As Integer) As DataSet
        Return objSQLHelper.ExecuteDataset("SP_Web_Search_GetMaterialList", SQLHelper.Param("@MaterialName", strMaterialName), SQLHelper.Param("@LibNo", intLibNo),
                                           SQLHelper.Param("@PageIndex", intCurrentPageIndex), SQLHelper.Param("@PageSize", intPageSize))
    End Function

    ''' <summary>
    ''' First result set only, with an empty table when the procedure selects none. The same applies
    ''' to the other TreeIDUC lookups below.
    ''' </summary>
    Public Function GetMaterialTreeIDUC(ByVal intMaterialNo As Int32) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_Search_GetMaterialTreeIDUC", SQLHelper.Param("@MaterialNo", intMaterialNo))
    End Function

    ''' <summary>
    ''' One labour number in, first result set out.
    ''' </summary>
    Public Function GetLabourTreeIDUC(ByVal intLabourNo As Int32) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_Search_GetLabourTreeIDUC", SQLHelper.Param("@LabourNo", intLabourNo))
    End Function

    ''' <summary>
    ''' One equipment number in, first result set out.
    ''' </summary>
    Public Function GetEquipTreeIDUC(ByVal intEquipNo As Int32) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_Search_GetEquipTreeIDUC", SQLHelper.Param("@EquipNo", intEquipNo))
    End Function

    ''' <summary>
    ''' Same shape as GetWBSTaskTreeIDUC but sent to a different procedure.
    ''' </summary>
    Public Function GetTaskTreeIDUC(ByVal intTaskNo As Int32) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_Search_GetTaskTreeIDUC", SQLHelper.Param("@TaskNo", intTaskNo))
    End Function

    ''' <summary>
    ''' Unpaged counterpart of GetTaskLibraryTaskList: the same three filters, with no page index or
    ''' page size.
    ''' </summary>
    Public Function GetTaskLibraryListUC(ByVal strName As String, ByVal intLibNo As Int32, ByVal intTaskType As Int32) As DataSet
        Return objSQLHelper.ExecuteDataset("SP_Web_Search_GetTaskLibraryListUC", SQLHelper.Param("@Name", strName), SQLHelper.Param("@LibNo", intLibNo), SQLHelper.Param("@TaskType", intTaskType))
    End Function

    ''' <summary>
    ''' Unpaged counterpart of GetMaterialList, so every row the procedure selects is returned at
    ''' once.
    ''' </summary>
    Public Function GetMaterialListUC(ByVal strMaterialName As String, ByVal intLibNo As Int32) As DataSet
        Return objSQLHelper.ExecuteDataset("SP_Web_Search_GetMaterialListUC", SQLHelper.Param("@MaterialName", strMaterialName), SQLHelper.Param("@LibNo", intLibNo))
    End Function

    ''' <summary>
    ''' Contractor name filter plus paging values. A Nothing name reaches the procedure as NULL.
    ''' </summary>
    Public Function GetContractorList(ByVal strContName As String, ByVal intCurrentPageIndex As Int32, ByVal intPageSize As Integer) As DataSet
        Return objSQLHelper.ExecuteDataset("SP_Web_Search_GetContractorList", SQLHelper.Param("@ContName", strContName),
                                           SQLHelper.Param("@PageIndex", intCurrentPageIndex), SQLHelper.Param("@PageSize", intPageSize))
    End Function

    ''' <summary>
    ''' Returns a DataTable, never Nothing. A caller reading Rows(0) must first check Rows.Count,
    ''' because an empty table comes back when the procedure selects no result set.
    ''' </summary>
    Public Function GetLibraryNo(ByVal intProjNo As Int32) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_Search_GetLibraryNo", SQLHelper.Param("@ProjNo", intProjNo))
    End Function

    ''' <summary>
    ''' Store name and project number, then paging values.
    ''' </summary>
    Public Function GetStoreList(ByVal strStoreName As String, ByVal intProjNo As Int32, ByVal intCurrentPageIndex As Int32, ByVal intPageSize As Integer) As DataSet
        Return objSQLHelper.ExecuteDataset("SP_Web_Search_GetStoreList", SQLHelper.Param("@StoreName", strStoreName), SQLHelper.Param("@ProjNo", intProjNo),
                                           SQLHelper.Param("@PageIndex", intCurrentPageIndex), SQLHelper.Param("@PageSize", intPageSize))
    End Function

    ''' <summary>
    ''' Five values: category text, user name and category type, then page index and page size.
    ''' </summary>
    Public Function GetMaterialCategoryList(ByVal strMaterialCategory As String, ByVal strUserNM As String, ByVal intMCatType As Int32, ByVal intCurrentPageIndex As Int32, ByVal intPageSize As Integer) As DataSet
        Return objSQLHelper.ExecuteDataset("SP_Web_Search_GetMaterialCategoryList", SQLHelper.Param("@MaterialCategory", strMaterialCategory), SQLHelper.Param("@UserName", strUserNM),
                                           SQLHelper.Param("@MCatType", intMCatType), SQLHelper.Param("@PageIndex", intCurrentPageIndex), SQLHelper.Param("@PageSize", intPageSize))
    End Function

    ''' <summary>
    ''' Vehicle number filter plus paging values.
    ''' </summary>
    Public Function GetVehicleList(ByVal strVehicleNo As String, ByVal intCurrentPageIndex As Int32, ByVal intPageSize As Integer) As DataSet
        Return objSQLHelper.ExecuteDataset("SP_Web_Search_GetVehicleList", SQLHelper.Param("@VehicleNo", strVehicleNo),
                                           SQLHelper.Param("@PageIndex", intCurrentPageIndex), SQLHelper.Param("@PageSize", intPageSize))
    End Function

    ''' <summary>
    ''' Paging values come first and the name last, the reverse of most searches in this class.
    ''' Positional callers must follow this signature, even though the procedure binds by name.
    ''' </summary>
    Public Function GetSupplierList(ByVal intCurrentPageIndex As Int32, ByVal intPageSize As Integer, ByVal strSuppName As String) As DataSet
        Return objSQLHelper.ExecuteDataset("SP_Web_Search_GetSupplierList", SQLHelper.Param("@PageIndex", intCurrentPageIndex), SQLHelper.Param("@PageSize", intPageSize),
                                           SQLHelper.Param("@SuppName", strSuppName))
    End Function

    Public Function GetAllPurchaseOrderList(ByVal ProjID As Int32, ByVal SupplierId As Int32, ByVal strPONo As String, ByVal intCurrentPageIndex As Int32, ByVal intPageSize As Integer) As DataSet
        Return objSQLHelper.ExecuteDataset("SP_Web_Search_GetAllPurchaseOrderList", SQLHelper.Param("@ProjId", ProjID), SQLHelper.Param("@SupplierId", SupplierId), SQLHelper.Param("@PONo", strPONo),
                                           SQLHelper.Param("@PageIndex", intCurrentPageIndex), SQLHelper.Param("@PageSize", intPageSize))
    End Function

    ''' <summary>
    ''' The Boolean is sent as a bit parameter, because SqlParameter infers SqlDbType.Bit from a
    ''' Boolean value.
    ''' </summary>
    Public Function GetPurchaseOrderList(ByVal intCurrentPageIndex As Int32, ByVal intPageSize As Integer, ByVal intProjNo As Int32, ByVal intSuppNo As Int32, ByVal boolIsExpiredPO As Boolean, ByVal strPoNo As String) As DataSet
        Return objSQLHelper.ExecuteDataset("SP_Web_Search_GetPurchaseOrderList", SQLHelper.Param("@PageIndex", intCurrentPageIndex), SQLHelper.Param("@PageSize", intPageSize),
                                           SQLHelper.Param("@ProjNo", intProjNo), SQLHelper.Param("@SuppNo", intSuppNo), SQLHelper.Param("@IsExpiredPO", boolIsExpiredPO), SQLHelper.Param("@PONo", strPoNo))
    End Function

    ''' <summary>
    ''' Paging values first, then the contractor id and work order number filter.
    ''' </summary>
    Public Function GetWorkOrderList(ByVal intCurrentPageIndex As Int32, ByVal intPageSize As Integer, ByVal intContractorId As Int32, ByVal strWoNo As String) As DataSet
        Return objSQLHelper.ExecuteDataset("SP_Web_Search_GetWorkOrderList", SQLHelper.Param("@PageIndex", intCurrentPageIndex), SQLHelper.Param("@PageSize", intPageSize),
                                           SQLHelper.Param("@ContractorId", intContractorId), SQLHelper.Param("@WONo", strWoNo))
    End Function

    ''' <summary>
    ''' Category id first, then the material name, library number and paging values.
    ''' </summary>
    Public Function GetMaterialListCategoryWise(ByVal intMaterialCategoryId As Int32, ByVal strMaterialName As String, ByVal intLibNo As Int32, ByVal intCurrentPageIndex As Int32, ByVal intPageSize As Integer) As DataSet
        Return objSQLHelper.ExecuteDataset("SP_Web_Search_GetMaterialListCategoryWise", SQLHelper.Param("@MaterialCategoryId", intMaterialCategoryId), SQLHelper.Param("@MaterialName", strMaterialName),
                                           SQLHelper.Param("@LibNo", intLibNo), SQLHelper.Param("@PageIndex", intCurrentPageIndex), SQLHelper.Param("@PageSize", intPageSize))
    End Function

    ''' <summary>
    ''' Seven values. The two Date arguments are value types, so they are never sent as NULL.
    ''' Passing Nothing gives DateTime.MinValue, which is below the SQL datetime range and fails
    ''' when the command runs, so a caller wanting a wide range must pass real dates.
    ''' </summary>
    Public Function GetChallanNoList(ByVal intCurrentPageIndex As Int32, ByVal intPageSize As Integer, ByVal intProjNo As Int32, ByVal intStoreNo As Int32, ByVal strChallanNo As String, ByVal dtFromDate As Date, ByVal dtToDate As Date) As DataSet
        Return objSQLHelper.ExecuteDataset("SP_Web_Search_GetChallanNoList", SQLHelper.Param("@PageIndex", intCurrentPageIndex), SQLHelper.Param("@PageSize", intPageSize),
                                           SQLHelper.Param("@ProjNo", intProjNo), SQLHelper.Param("@StoreNo", intStoreNo), SQLHelper.Param("@ChallanNo", strChallanNo),
                                           SQLHelper.Param("@FromDate", dtFromDate), SQLHelper.Param("@ToDate", dtToDate))
    End Function

    ''' <summary>
    ''' Paging values first, then the library number and category name.
    ''' </summary>
    Public Function GetLabourCategoryLibList(ByVal intCurrentPageIndex As Int32, ByVal intPageSize As Integer, ByVal intLibNo As Int32, ByVal strCategoryName As String) As DataSet
        Return objSQLHelper.ExecuteDataset("SP_Web_Search_GetLabourCategoryLibList", SQLHelper.Param("@PageIndex", intCurrentPageIndex), SQLHelper.Param("@PageSize", intPageSize),
                                           SQLHelper.Param("@LibNo", intLibNo), SQLHelper.Param("@CategoryName", strCategoryName))
    End Function

    ''' <summary>
    ''' Paging values first, then the library number and labour name.
    ''' </summary>
    Public Function GetLabourList(ByVal intCurrentPageIndex As Int32, ByVal intPageSize As Integer, ByVal intLibNo As Int32, ByVal strLabourName As String) As DataSet
        Return objSQLHelper.ExecuteDataset("SP_Web_Search_GetLabourList", SQLHelper.Param("@PageIndex", intCurrentPageIndex), SQLHelper.Param("@PageSize", intPageSize),
                                           SQLHelper.Param("@LibNo", intLibNo), SQLHelper.Param("@LabourName", strLabourName))
    End Function

    ''' <summary>
    ''' Unpaged counterpart of GetLabourList, with the library number before the name.
    ''' </summary>
    Public Function GetLabourListUC(ByVal intLibNo As Int32, ByVal strLabourName As String) As DataSet
        Return objSQLHelper.ExecuteDataset("SP_Web_Search_GetLabourListUC", SQLHelper.Param("@LibNo", intLibNo), SQLHelper.Param("@LabourName", strLabourName))
    End Function

    ''' <summary>
    ''' Paging values first, then the project id and work order number.
    ''' </summary>
    Public Function GetWONOList(ByVal intCurrentPageIndex As Int32, ByVal intPageSize As Integer, ByVal intProjId As Int32, ByVal strWoNo As String) As DataSet
        Return objSQLHelper.ExecuteDataset("SP_Web_Search_GetWONOList", SQLHelper.Param("@PageIndex", intCurrentPageIndex), SQLHelper.Param("@PageSize", intPageSize),
                                           SQLHelper.Param("@ProjId", intProjId), SQLHelper.Param("@WONo", strWoNo))
    End Function

    ''' <summary>
    ''' Paging values first, then the library number and equipment name.
    ''' </summary>
    Public Function GetEquipList(ByVal intCurrentPageIndex As Int32, ByVal intPageSize As Integer, ByVal intLibNo As Int32, ByVal strEquipName As String) As DataSet
        Return objSQLHelper.ExecuteDataset("SP_Web_Search_GetEquipList", SQLHelper.Param("@PageIndex", intCurrentPageIndex), SQLHelper.Param("@PageSize", intPageSize),
                                           SQLHelper.Param("@LibNo", intLibNo), SQLHelper.Param("@EquipName", strEquipName))
    End Function

    ''' <summary>
    ''' Paging values first, then the project id and bill number.
    ''' </summary>
    Public Function GetBillNoList(ByVal intCurrentPageIndex As Int32, ByVal intPageSize As Integer, ByVal intProjId As Int32, ByVal strBillNo As String) As DataSet
        Return objSQLHelper.ExecuteDataset("SP_Web_Search_GetBillNoList", SQLHelper.Param("@PageIndex", intCurrentPageIndex), SQLHelper.Param("@PageSize", intPageSize),
                                           SQLHelper.Param("@ProjId", intProjId), SQLHelper.Param("@BillNo", strBillNo))
    End Function

    ''' <summary>
    ''' The project id comes before the paging values and the supplier name comes last. This order
    ''' differs from GetSupplierList's signature.
    ''' </summary>
    Public Function GetPendingSupplierList(ByVal intProjectId As Int32, ByVal intCurrentPageIndex As Int32, ByVal intPageSize As Integer, ByVal strSuppName As String) As DataSet
        Return objSQLHelper.ExecuteDataset("SP_Web_Search_GetPendingSupplierList", SQLHelper.Param("@ProjectId", intProjectId), SQLHelper.Param("@PageIndex", intCurrentPageIndex),
                                           SQLHelper.Param("@PageSize", intPageSize), SQLHelper.Param("@SuppName", strSuppName))
    End Function
End Class
