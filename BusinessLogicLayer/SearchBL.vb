' Passes search and lookup requests straight to the data layer's SearchDL and returns its DataSet
' or DataTable untouched. Every method builds a new SearchDL, forwards its arguments in the order
' SearchDL expects, and returns the result. Nothing here filters, validates or catches exceptions,
' so a Nothing result or a database error reaches the caller as is. The class has no fields, so
' its instances hold no state between calls. Paged searches take a current page index and a page
' size; the methods ending in UC, and GetLibraryNo, take neither.
Imports DataAccessLayer
Imports System.Data
Imports System.Data.SqlClient
Public Class SearchBL
    ''' <summary>
    ''' Filters by name text and a library number. The four arguments reach SearchDL in the order
    ''' they arrive, so the library number goes second and the page size last.
    ''' </summary>
    Public Function GetMaterialLibrarySearchPaging(ByVal strName As String, ByVal intLibNo As Int32, ByVal intCurrentPageIndex As Int32, ByVal intPageSize As Integer) As DataSet
        ' The local variable has the same name as its type, and in Visual Basic the call on the
        ' next line goes through this new instance. The instance is dropped when the method
        ' returns.
        Dim SearchDL As SearchDL = New SearchDL()
        Return (SearchDL.GetMaterialLibrarySearchPaging(strName, intLibNo, intCurrentPageIndex, intPageSize))
    End Function
    ''' <summary>
    ''' Works like the library search without a library number, so only the name text and the two
    ''' paging values are forwarded.
    ''' </summary>
    Public Function GetMaterialMasterSearchPaging(ByVal strName As String, ByVal intCurrentPageIndex As Int32, ByVal intPageSize As Integer) As DataSet
        Dim SearchDL As SearchDL = New SearchDL()
        Return (SearchDL.GetMaterialMasterSearchPaging(strName, intCurrentPageIndex, intPageSize))
    End Function
    Public Function GetLabourMasterSearchPaging(ByVal strName As String, ByVal intCurrentPageIndex As Int32, ByVal intPageSize As Integer) As DataSet
        Dim SearchDL As SearchDL = New SearchDL()
        Return (SearchDL.GetLabourMasterSearchPaging(strName, intCurrentPageIndex, intPageSize))
    End Function
    ''' <summary>
    ''' The library number sits between the name and the paging values, the same layout as the
    ''' material library search above.
    ''' </summary>
    Public Function GetLabourLibrarySearchPaging(ByVal strName As String, ByVal intLibNo As Int32, ByVal intCurrentPageIndex As Int32, ByVal intPageSize As Integer) As DataSet
        Dim SearchDL As SearchDL = New SearchDL()
        Return (SearchDL.GetLabourLibrarySearchPaging(strName,intLibNo, intCurrentPageIndex, intPageSize))
    End Function

    Public Function GetEquipmentLibrarySearchPaging(ByVal strName As String, ByVal intLibNo As Int32, ByVal intCurrentPageIndex As Int32, ByVal intPageSize As Integer) As DataSet
        Dim SearchDL As SearchDL = New SearchDL()
        Return (SearchDL.GetEquipmentLibrarySearchPaging(strName, intLibNo, intCurrentPageIndex, intPageSize))
    End Function
    ''' <summary>
    ''' Takes no paging values, so whatever SearchDL returns for this name and library comes back as
    ''' a single DataSet.
    ''' </summary>
    Public Function GetEquipmentLibraryUC(ByVal strName As String, ByVal intLibNo As Int32) As DataSet
        Dim SearchDL As SearchDL = New SearchDL()
        Return (SearchDL.GetEquipmentLibraryUC(strName, intLibNo))
    End Function
    ''' <summary>
    ''' Scopes the name search by both a task number and a project number, with the paging pair
    ''' last.
    ''' </summary>
    Public Function GetWBSTaskList(ByVal strName As String, ByVal intTaskNo As Int32, ByVal intProjNo As Int32, ByVal intCurrentPageIndex As Int32, ByVal intPageSize As Integer) As DataSet
        Dim SearchDL As SearchDL = New SearchDL()
        Return (SearchDL.GetWBSTaskList(strName, intTaskNo, intProjNo, intCurrentPageIndex, intPageSize))
    End Function
    ''' <summary>
    ''' Unpaged WBS lookup. The second argument here is a task type, not the task number that
    ''' GetWBSTaskList takes in that position.
    ''' </summary>
    Public Function GetWBSTaskListUC(ByVal strName As String, ByVal intTaskType As Int32, ByVal intProjNo As Int32) As DataSet
        Dim SearchDL As SearchDL = New SearchDL()
        Return (SearchDL.GetWBSTaskListUC(strName, intTaskType, intProjNo))
    End Function
    ''' <summary>
    ''' Keyed only on a task number, and returns a DataTable rather than a DataSet.
    ''' </summary>
    Public Function GetWBSTaskTreeIDUC(ByVal intTaskNo As Int32) As DataTable
        Dim SearchDL As SearchDL = New SearchDL()
        Return (SearchDL.GetWBSTaskTreeIDUC(intTaskNo))
    End Function

    ''' <summary>
    ''' Carries both a library number and a task type ahead of the paging values.
    ''' </summary>
    Public Function GetTaskLibraryTaskList(ByVal strName As String, ByVal intLibNo As Int32, ByVal intTaskType As Int32, ByVal intCurrentPageIndex As Int32, ByVal intPageSize As Integer) As DataSet
        Dim SearchDL As SearchDL = New SearchDL()
        Return (SearchDL.GetTaskLibraryTaskList(strName, intLibNo, intTaskType, intCurrentPageIndex, intPageSize))
    End Function

    ''' <summary>
    ''' Forwards project name text and a user name, then the page index and page size.
    ''' </summary>
    Public Function GetProjectist(ByVal strPojName As String, ByVal strPCUserName As String, ByVal intCurrentPageIndex As Int32, ByVal intPageSize As Integer) As DataSet
        Dim SearchDL As SearchDL = New SearchDL()
        Return (SearchDL.GetProjectist(strPojName, strPCUserName, intCurrentPageIndex, intPageSize))
    End Function
    ''' <summary>
    ''' Same argument layout as GetMaterialLibrarySearchPaging, but it calls a separate SearchDL
    ''' method.
    ''' </summary>
    Public Function GetMaterialList(ByVal strMaterialName As String, ByVal intLibNo As Int32, ByVal intCurrentPageIndex As Int32, ByVal intPageSize As Integer) As DataSet
        Dim SearchDL As SearchDL = New SearchDL()
        Return (SearchDL.GetMaterialList(strMaterialName, intLibNo, intCurrentPageIndex, intPageSize))
    End Function
    ''' <summary>
    ''' The material, labour, equipment and task tree lookups that follow all take a single number
    ''' and return SearchDL's DataTable directly.
    ''' </summary>
    Public Function GetMaterialTreeIDUC(ByVal intMaterialNo As Int32) As DataTable
        Dim SearchDL As SearchDL = New SearchDL()
        Return (SearchDL.GetMaterialTreeIDUC(intMaterialNo))
    End Function
    Public Function GetLabourTreeIDUC(ByVal intLabourNo As Int32) As DataTable
        Dim SearchDL As SearchDL = New SearchDL()
        Return (SearchDL.GetLabourTreeIDUC(intLabourNo))
    End Function
    Public Function GetEquipTreeIDUC(ByVal intEquipNo As Int32) As DataTable
        Dim SearchDL As SearchDL = New SearchDL()
        Return (SearchDL.GetEquipTreeIDUC(intEquipNo))
    End Function
    Public Function GetTaskTreeIDUC(ByVal intTaskNo As Int32) As DataTable
        Dim SearchDL As SearchDL = New SearchDL()
        Return (SearchDL.GetTaskTreeIDUC(intTaskNo))
    End Function
    ''' <summary>
    ''' Same filters as GetTaskLibraryTaskList without the paging pair.
    ''' </summary>
    Public Function GetTaskLibraryListUC(ByVal strName As String, ByVal intLibNo As Int32, ByVal intTaskType As Int32) As DataSet
        Dim SearchDL As SearchDL = New SearchDL()
        Return (SearchDL.GetTaskLibraryListUC(strName, intLibNo, intTaskType))
    End Function
    Public Function GetMaterialListUC(ByVal strMaterialName As String, ByVal intLibNo As Int32) As DataSet
        Dim SearchDL As SearchDL = New SearchDL()
        Return (SearchDL.GetMaterialListUC(strMaterialName, intLibNo))
    End Function
    Public Function GetContractorList(ByVal strContName As String, ByVal intCurrentPageIndex As Int32, ByVal intPageSize As Integer) As DataSet
        Dim SearchDL As SearchDL = New SearchDL()
        Return (SearchDL.GetContractorList(strContName, intCurrentPageIndex, intPageSize))
    End Function
    ''' <summary>
    ''' Takes only a project number: no name filter and no paging.
    ''' </summary>
    Public Function GetLibraryNo(ByVal intProjNo As Int32) As DataTable
        Dim SearchDL As SearchDL = New SearchDL()
        Return (SearchDL.GetLibraryNo(intProjNo))
    End Function
    Public Function GetStoreList(ByVal strStoreName As String, ByVal intProjNo As Int32, ByVal intCurrentPageIndex As Int32, ByVal intPageSize As Integer) As DataSet
        Dim SearchDL As SearchDL = New SearchDL()
        Return (SearchDL.GetStoreList(strStoreName, intProjNo, intCurrentPageIndex, intPageSize))
    End Function
    ''' <summary>
    ''' Forwards category name text, a user name and a category type value, then the paging pair.
    ''' </summary>
    Public Function GetMaterialCategoryList(ByVal strMaterialCategory As String, ByVal strUserNM As String, ByVal intMCatType As Int32, ByVal intCurrentPageIndex As Int32, ByVal intPageSize As Integer) As DataSet
        Dim SearchDL As SearchDL = New SearchDL()
        Return (SearchDL.GetMaterialCategoryList(strMaterialCategory, strUserNM, intMCatType, intCurrentPageIndex, intPageSize))
    End Function
    Public Function GetVehicleList(ByVal strVehicleNo As String, ByVal intCurrentPageIndex As Int32, ByVal intPageSize As Integer) As DataSet
        Dim SearchDL As SearchDL = New SearchDL()
        Return (SearchDL.GetVehicleList(strVehicleNo, intCurrentPageIndex, intPageSize))
    End Function
    ''' <summary>
    ''' The argument order differs from most searches here: page index and page size come first and
    ''' the supplier name last. SearchDL receives them in that same order.
    ''' </summary>
    Public Function GetSupplierList(ByVal intCurrentPageIndex As Int32, ByVal intPageSize As Integer, ByVal strSuppName As String) As DataSet
        Dim SearchDL As SearchDL = New SearchDL()
        Return (SearchDL.GetSupplierList(intCurrentPageIndex, intPageSize, strSuppName))
    End Function
    ''' <summary>
    ''' Takes project and supplier ids, then PO number text, then paging. GetPurchaseOrderList below
    ''' puts the paging values first instead.
    ''' </summary>
    Public Function GetAllPurchaseOrderList(ByVal ProjID As Int32, ByVal SupplierId As Int32, ByVal strPONo As String, ByVal intCurrentPageIndex As Int32, ByVal intPageSize As Integer) As DataSet
        Dim SearchDL As SearchDL = New SearchDL()
        Return (SearchDL.GetAllPurchaseOrderList(ProjID, SupplierId, strPONo, intCurrentPageIndex, intPageSize))
    End Function
    ''' <summary>
    ''' Paging values lead, followed by project, supplier, a Boolean for expired orders and the PO
    ''' number text. The Boolean is passed through without being read here.
    ''' </summary>
    Public Function GetPurchaseOrderList(ByVal intCurrentPageIndex As Int32, ByVal intPageSize As Integer, ByVal intProjNo As Int32, ByVal intSuppNo As Int32, ByVal boolIsExpiredPO As Boolean, ByVal strPoNo As String) As DataSet
        Dim SearchDL As SearchDL = New SearchDL()
        Return (SearchDL.GetPurchaseOrderList(intCurrentPageIndex, intPageSize, intProjNo, intSuppNo, boolIsExpiredPO, strPoNo))
    End Function
    Public Function GetWorkOrderList(ByVal intCurrentPageIndex As Int32, ByVal intPageSize As Integer, ByVal intContractorId As Int32, ByVal strWoNo As String) As DataSet
        Dim SearchDL As SearchDL = New SearchDL()
        Return (SearchDL.GetWorkOrderList(intCurrentPageIndex, intPageSize, intContractorId, strWoNo))
    End Function
    ''' <summary>
    ''' Adds a material category id in front of the arguments GetMaterialList takes.
    ''' </summary>
    Public Function GetMaterialListCategoryWise(ByVal intMaterialCategoryId As Int32, ByVal strMaterialName As String, ByVal intLibNo As Int32, ByVal intCurrentPageIndex As Int32, ByVal intPageSize As Integer) As DataSet
        Dim SearchDL As SearchDL = New SearchDL()
        Return (SearchDL.GetMaterialListCategoryWise(intMaterialCategoryId, strMaterialName, intLibNo, intCurrentPageIndex, intPageSize))
    End Function
    ''' <summary>
    ''' Both dates are Date values, so passing Nothing yields the default Date rather than an absent
    ''' filter. Both dates are forwarded exactly as given.
    ''' </summary>
    Public Function GetChallanNoList(ByVal intCurrentPageIndex As Int32, ByVal intPageSize As Integer, ByVal intProjNo As Int32, ByVal intStoreNo As Int32, ByVal strChallanNo As String, ByVal dtFromDate As Date, ByVal dtToDate As Date) As DataSet
        Dim SearchDL As SearchDL = New SearchDL()
        Return (SearchDL.GetChallanNoList(intCurrentPageIndex, intPageSize, intProjNo, intStoreNo, strChallanNo, dtFromDate, dtToDate))
    End Function
    ''' <summary>
    ''' Paging values come first, then the library number and the category name text.
    ''' </summary>
    Public Function GetLabourCategoryLibList(ByVal intCurrentPageIndex As Int32, ByVal intPageSize As Integer, ByVal intLibNo As Int32, ByVal strCategoryName As String) As DataSet
        Dim SearchDL As SearchDL = New SearchDL()
        Return (SearchDL.GetLabourCategoryLibList(intCurrentPageIndex, intPageSize, intLibNo, strCategoryName))
    End Function
    ''' <summary>
    ''' Same layout as GetLabourCategoryLibList, applied to labour names.
    ''' </summary>
    Public Function GetLabourList(ByVal intCurrentPageIndex As Int32, ByVal intPageSize As Integer, ByVal intLibNo As Int32, ByVal strLabourName As String) As DataSet
        Dim SearchDL As SearchDL = New SearchDL()
        Return (SearchDL.GetLabourList(intCurrentPageIndex, intPageSize, intLibNo, strLabourName))
    End Function
    ''' <summary>
    ''' The library number comes before the name, the reverse of GetEquipmentLibraryUC and
    ''' GetMaterialListUC.
    ''' </summary>
    Public Function GetLabourListUC(ByVal intLibNo As Int32, ByVal strLabourName As String) As DataSet
        Dim SearchDL As SearchDL = New SearchDL()
        Return (SearchDL.GetLabourListUC(intLibNo, strLabourName))
    End Function
    Public Function GetWONOList(ByVal intCurrentPageIndex As Int32, ByVal intPageSize As Integer, ByVal intProjId As Int32, ByVal strWoNo As String) As DataSet
        Dim SearchDL As SearchDL = New SearchDL()
        Return (SearchDL.GetWONOList(intCurrentPageIndex, intPageSize, intProjId, strWoNo))
    End Function
    Public Function GetEquipList(ByVal intCurrentPageIndex As Int32, ByVal intPageSize As Integer, ByVal intLibNo As Int32, ByVal strEquipName As String) As DataSet
        Dim SearchDL As SearchDL = New SearchDL()
        Return (SearchDL.GetEquipList(intCurrentPageIndex, intPageSize, intLibNo, strEquipName))
    End Function
    Public Function GetBillNoList(ByVal intCurrentPageIndex As Int32, ByVal intPageSize As Integer, ByVal intProjId As Int32, ByVal strBillNo As String) As DataSet
        Dim SearchDL As SearchDL = New SearchDL()
        Return SearchDL.GetBillNoList(intCurrentPageIndex, intPageSize, intProjId, strBillNo)
    End Function
    ''' <summary>
    ''' The project id comes before the paging pair, and the supplier name text comes last.
    ''' </summary>
    Public Function GetPendingSupplierList(ByVal intProjectId As Int32, ByVal intCurrentPageIndex As Int32, ByVal intPageSize As Integer, ByVal strSuppName As String) As DataSet
        Dim SearchDL As SearchDL = New SearchDL()
        Return SearchDL.GetPendingSupplierList(intProjectId, intCurrentPageIndex, intPageSize, strSuppName)
    End Function
    
End Class
