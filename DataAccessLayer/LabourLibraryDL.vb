Imports System.Data
Imports System.Data.SqlClient
Imports HighriseEntityFramework
Imports Newtonsoft.Json

Public Class LabourLibraryDL
    ''' <summary>
    ''' Each instance owns one SQLHelper, which all the methods share. LabourParams builds the
    ''' parameters that the two update calls have in common.
    ''' </summary>
    Private objSQLHelper As New SQLHelper

    Public Function GetLabourNodeListFromLabourLib(ByVal intLibraryNo As Integer, ByVal intParentNodeNo As Integer) As DataTable
        ' The library and parent node numbers go as integers. The returned table lists the labour
        ' nodes the procedure finds under that parent in that library.
        Return objSQLHelper.ExecuteDataTable("SP_Web_LabourLibrary_GetLabourNodeListFromLabourLib", SQLHelper.Param("@LibraryNo", intLibraryNo), SQLHelper.Param("@ParentNodeNo", intParentNodeNo))
    End Function

    Public Function GetLabourMasterLookupsData(ByVal GUID As Integer) As DataSet
        ' Only GUID is sent, and the whole DataSet comes back, so the caller reads each lookup
        ' from its own table in the set.
        Return objSQLHelper.ExecuteDataset("SP_Web_LabourLibrary_GetLabourMasterLookupsData", SQLHelper.Param("@GUID", GUID))
    End Function

    Public Function GetLabourLibraryLookupsData(ByVal intLibraryNo As Integer, ByVal GUID As Integer) As DataSet
        ' This works like GetLabourMasterLookupsData but also sends the library number, so the
        ' lookups are tied to one library.
        Return objSQLHelper.ExecuteDataset("SP_Web_LabourLibrary_GetLabourLibraryLookupsData", SQLHelper.Param("@LibraryNo", intLibraryNo), SQLHelper.Param("@GUID", GUID))
    End Function

    Public Function GetLabourMasterDetails(ByVal intLabourNo As Integer) As DataTable
        ' Only the labour number is sent, so master details are read without a library.
        ' GetLabourLibraryDetails adds the library number.
        Return objSQLHelper.ExecuteDataTable("SP_Web_LabourLibrary_GetLabourMasterDetails", SQLHelper.Param("@LabourNo", intLabourNo))
    End Function

    Public Function GetLabourLibraryDetails(ByVal intLabourNo As Integer, ByVal intLibraryNo As Integer) As DataTable
        ' The labour number and the library number are both sent, so the same labour can return
        ' different details in different libraries.
        Return objSQLHelper.ExecuteDataTable("SP_Web_LabourLibrary_GetLabourLibraryDetails", SQLHelper.Param("@LabourNo", intLabourNo), SQLHelper.Param("@LibraryNo", intLibraryNo))
    End Function

    ''' <summary>
    ''' The labour fields the library page sets before an update, plus the user name.
    ''' </summary>
    Private Function LabourParams(ByVal objLabour As Labour, ByVal UserName As String) As SqlParameter()
        ' A new array and new SqlParameter objects are built on every call. This matters because a
        ' SqlParameter already added to one command's collection cannot be added to another, so
        ' sharing a single array across calls would fail. Both update procedures receive exactly
        ' these fourteen values, so a field added here reaches both.
        Return {SQLHelper.Param("@LibraryNo", objLabour.LibraryNo), SQLHelper.Param("@LabourNo", objLabour.LabourNo), SQLHelper.Param("@LabourName", objLabour.LabourName),
                SQLHelper.Param("@MinimumWorkQty", objLabour.MinimumWorkQuantity), SQLHelper.Param("@LabourRate", objLabour.LabourRate), SQLHelper.Param("@UnitNo", objLabour.UnitNo),
                SQLHelper.Param("@TypeOfEmp", objLabour.TypeOfEmp), SQLHelper.Param("@LCat1", objLabour.LabourCategory1), SQLHelper.Param("@LCat2", objLabour.LabourCategory2),
                SQLHelper.Param("@LCat3", objLabour.LabourCategory3), SQLHelper.Param("@LabourRateBasic", objLabour.LabourRate_Basic),
                SQLHelper.Param("@TaxSchemeId", objLabour.Tax_Scheme_Id), SQLHelper.Param("@TaxAmt", objLabour.Tax_Amt), SQLHelper.Param("@UserName", UserName)}
    End Function

    Public Function UpdateLabourMasterDetails(ByVal objLabour As Labour, ByVal UserName As String) As Integer
        ' The master update uses the shared LabourParams set, so it receives @LibraryNo and the
        ' category fields even though its procedure name refers to the master.
        Return objSQLHelper.ExecuteInteger("SP_Web_LabourLibrary_UpdateLabourMasterDetails", LabourParams(objLabour, UserName))
    End Function

    Public Function UpdateLabourLibraryDetails(ByVal objLabour As Labour, ByVal UserName As String) As Integer
        ' This calls the library-level procedure with the same LabourParams set as the master
        ' update. The only difference between the two calls is the procedure name.
        Return objSQLHelper.ExecuteInteger("SP_Web_LabourLibrary_UpdateLabourLibraryDetails", LabourParams(objLabour, UserName))
    End Function

    Public Function UpdateLabourCategoryDetails(ByVal objLabour As Labour, ByVal UserName As String) As Integer
        ' This sends only the keys, the three category fields and the user name, so rates, units
        ' and tax values are not part of this call.
        Return objSQLHelper.ExecuteInteger("SP_Web_LabourLibrary_UpdateLabourCategoryDetails", SQLHelper.Param("@LibraryNo", objLabour.LibraryNo),
                                           SQLHelper.Param("@LabourNo", objLabour.LabourNo), SQLHelper.Param("@LCat1", objLabour.LabourCategory1),
                                           SQLHelper.Param("@LCat2", objLabour.LabourCategory2), SQLHelper.Param("@LCat3", objLabour.LabourCategory3), SQLHelper.Param("@UserName", UserName))
    End Function

    Public Function DeleteLabour(ByVal intLabourNo As Integer, ByVal UserName As String) As Integer
        ' The labour number and the acting user's name are the only inputs, and ExecuteInteger's
        ' result is returned unchanged.
        Return objSQLHelper.ExecuteInteger("SP_Web_LabourLibrary_DeleteLabour", SQLHelper.Param("@LabourNo", intLabourNo), SQLHelper.Param("@UserName", UserName))
    End Function

    Public Function GetLabourStatus(ByVal intLabourNo As Integer, ByVal UserName As String) As Integer
        ' Although it is named as a read, this goes through ExecuteInteger with the user name. The
        ' status is the Integer that call returns.
        Return objSQLHelper.ExecuteInteger("SP_Web_LabourLibrary_GetLabourStatus", SQLHelper.Param("@LabourNo", intLabourNo), SQLHelper.Param("@UserName", UserName))
    End Function

    Public Function GetSimilarTreeIDs(ByVal strGroupNodeTreeID As String) As DataTable
        ' The group node's tree id is sent as a string, and the procedure returns the matching
        ' tree ids as table rows.
        Return objSQLHelper.ExecuteDataTable("SP_Web_LabourLibrary_GetSimilarTreeIDs", SQLHelper.Param("@TreeId", strGroupNodeTreeID))
    End Function

    Public Function GetLabourNoForLabourName(ByVal GUID As Integer, ByVal strLabourName As String) As DataTable
        ' The lookup is by GUID and name. A name shared by several labour items can therefore give
        ' more than one row, and the caller must choose among them.
        Return objSQLHelper.ExecuteDataTable("SP_Web_LabourLibrary_GetLabourNoForLabourName", SQLHelper.Param("@GUID", GUID), SQLHelper.Param("@LabourName", strLabourName))
    End Function

    Public Function GetLabourNoForLabourNameAndLibNo(ByVal strLabourName As String, ByVal intLibNo As Integer) As DataTable
        ' This is the same name lookup scoped by library number instead of GUID.
        Return objSQLHelper.ExecuteDataTable("SP_Web_LabourLibrary_GetLabourNoForLabourNameAndLibNo", SQLHelper.Param("@LabourName", strLabourName), SQLHelper.Param("@LibraryNo", intLibNo))
    End Function

    Public Function AddNewLabourAndDetails(ByVal objLabour As Labour, ByVal UserName As String) As Dictionary(Of String, Object)
        ' @LabourNo, @MasterNo and @TreeId go in as inputs, while the procedure's results come
        ' back through @Labour_No and @Tree_ID. Unlike AddEquipmentDetails, the output names carry
        ' the "@", so callers read the dictionary by whatever key ExecuteOutput forms from these
        ' names. The tree id output allows 500 characters.
        Return objSQLHelper.ExecuteOutput("SP_Web_LabourLibrary_AddNewLabourAndDetails", SQLHelper.Param("@LabourName", objLabour.LabourName),
                                          SQLHelper.Param("@LabourTypeNo", objLabour.LabourTypeNo), SQLHelper.Param("@LabourChildNo", objLabour.LabourChildNo),
                                          SQLHelper.Param("@MinimumWorkQty", objLabour.MinimumWorkQuantity), SQLHelper.Param("@TypeOfEmp", objLabour.TypeOfEmp),
                                          SQLHelper.Param("@LibraryNo", objLabour.LibraryNo), SQLHelper.Param("@LabourRate", objLabour.LabourRate),
                                          SQLHelper.Param("@UnitNo", objLabour.UnitNo), SQLHelper.Param("@MasterNo", objLabour.MasterNo), SQLHelper.Param("@LabourNo", objLabour.LabourNo),
                                          SQLHelper.Param("@TreeId", objLabour.TreeID), SQLHelper.Param("@LabourRateBasic", objLabour.LabourRate_Basic),
                                          SQLHelper.Param("@TaxSchemeId", objLabour.Tax_Scheme_Id), SQLHelper.Param("@TaxAmt", objLabour.Tax_Amt), SQLHelper.Param("@UserName", UserName),
                                          SQLHelper.OutParam("@Labour_No", SqlDbType.Int), SQLHelper.OutParam("@Tree_ID", SqlDbType.VarChar, 500))
    End Function

    Public Function CutPasteTreeNode(ByVal intDestinationTaskNo As Integer, ByVal strSourceTaskTreeID As String, ByVal intToLibraryNo As Integer, ByVal UserName As String) As Integer
        ' This has the same shape as the equipment cut and paste: a string source tree id, an
        ' integer destination, the target library and the user name.
        Return objSQLHelper.ExecuteInteger("SP_Web_LabourLibrary_CutPasteTreeNode", SQLHelper.Param("@DestinationNo", intDestinationTaskNo), SQLHelper.Param("@SourceTreeId", strSourceTaskTreeID),
                                           SQLHelper.Param("@ToLibraryNo", intToLibraryNo), SQLHelper.Param("@UserName", UserName))
    End Function

    Public Function GetPageList(ByVal MODULE_ID As Integer) As DataTable
        ' MODULE_ID is sent as @ModuleId, and the returned table lists the pages for that module.
        Return objSQLHelper.ExecuteDataTable("SP_Web_LabourLibrary_GetPageList", SQLHelper.Param("@ModuleId", MODULE_ID))
    End Function

    Public Function GetControlsList(ByVal pageNo As Double, ByVal GUID As Integer) As DataTable
        ' pageNo is a Double here, and it goes to the procedure as such together with GUID.
        Return objSQLHelper.ExecuteDataTable("SP_Web_LabourLibrary_GetControlsList", SQLHelper.Param("@PageNo", pageNo), SQLHelper.Param("@GUID", GUID))
    End Function

    Public Function SaveControls(ByVal dt As DataTable, ByVal GUID As Integer) As Integer
        ' Json.NET writes a DataTable as an array of objects, one per row, with each column name
        ' as a property name. Renaming a column therefore changes the JSON the procedure receives
        ' through @Controls.
        Return objSQLHelper.ExecuteInteger("SP_Web_LabourLibrary_SaveControls", SQLHelper.Param("@Controls", JsonConvert.SerializeObject(dt)), SQLHelper.Param("@GUID", GUID))
    End Function
End Class
