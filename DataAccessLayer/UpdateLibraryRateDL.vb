Imports System.Data

Public Class UpdateLibraryRateDL
    ''' <summary>
    ''' One SQLHelper per instance, shared by every rate lookup and update below.
    ''' </summary>
    Private objSQLHelper As New SQLHelper

    ''' <summary>
    ''' The labour and material master lookups take only the library type and return a DataTable
    ''' each.
    ''' </summary>
    Public Function GetLabourMasterRate(ByVal intLibType As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_UpdateLibraryRate_GetLabourMasterRate", SQLHelper.Param("@LibType", intLibType))
    End Function

    Public Function GetMaterialMasterRate(ByVal intLibType As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_UpdateLibraryRate_GetMaterialMasterRate", SQLHelper.Param("@LibType", intLibType))
    End Function

    ''' <summary>
    ''' Paged by tree id. The page index and size pass straight to the procedure, and every result
    ''' set comes back in the DataSet.
    ''' </summary>
    Public Function GetMaterialLibraryRate(ByVal strTreeId As String, ByVal intpageindex As Integer, ByVal intpagesize As Integer) As DataSet
        Return objSQLHelper.ExecuteDataset("SP_Web_UpdateLibraryRate_GetMaterialLibraryRate", SQLHelper.Param("@TreeId", strTreeId), SQLHelper.Param("@PageIndex", intpageindex),
                                           SQLHelper.Param("@PageSize", intpagesize))
    End Function

    ''' <summary>
    ''' Same parameters and paging as GetMaterialLibraryRate, run against the labour procedure.
    ''' </summary>
    Public Function GetLabourLibraryRate(ByVal strTreeId As String, ByVal intpageindex As Integer, ByVal intpagesize As Integer) As DataSet
        Return objSQLHelper.ExecuteDataset("SP_Web_UpdateLibraryRate_GetLabourLibraryRate", SQLHelper.Param("@TreeId", strTreeId), SQLHelper.Param("@PageIndex", intpageindex),
                                           SQLHelper.Param("@PageSize", intpagesize))
    End Function

    ''' <summary>
    ''' The material number, type, date window and RMId are all passed as they are. The dates go as
    ''' Date values, so any time part reaches the procedure too.
    ''' </summary>
    Public Function GetRateMaterialMasterDetails(ByVal intMaterialNo As Integer, ByVal intType As Integer, ByVal dtFromDate As Date, ByVal dtToDate As Date, ByVal intRMId As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_UpdateLibraryRate_GetRateMaterialMasterDetails", SQLHelper.Param("@MaterialNo", intMaterialNo), SQLHelper.Param("@Type", intType),
                                             SQLHelper.Param("@FromDate", dtFromDate), SQLHelper.Param("@ToDate", dtToDate), SQLHelper.Param("@RMId", intRMId))
    End Function

    ''' <summary>
    ''' The scalar comes back as Object with no conversion, so callers must handle whatever the
    ''' procedure yields, including DBNull, before treating it as a number.
    ''' </summary>
    Public Function CalculateMaterialRateTax(ByVal intRmdetailId As Integer, ByVal intType As Integer) As Object
        Return objSQLHelper.ExecuteScalar("SP_Web_UpdateLibraryRate_CalculateMaterialRateTax", SQLHelper.Param("@RmdetailId", intRmdetailId), SQLHelper.Param("@Type", intType))
    End Function

    ''' <summary>
    ''' The latest, lowest and highest labour lookups take identical parameters and differ only in
    ''' the procedure. Calling all three with the same labour number, window and RMId gives the
    ''' three figures for one window.
    ''' </summary>
    Public Function GetLatestLabourRate(ByVal intLabourNo As Integer, ByVal dtFromDate As Date, ByVal dtToDate As Date, ByVal intRMId As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_UpdateLibraryRate_GetLatestLabourRate", SQLHelper.Param("@LabourNo", intLabourNo), SQLHelper.Param("@FromDate", dtFromDate),
                                             SQLHelper.Param("@ToDate", dtToDate), SQLHelper.Param("@RMId", intRMId))
    End Function

    Public Function GetLowestLabourRate(ByVal intLabourNo As Integer, ByVal dtFromDate As Date, ByVal dtToDate As Date, ByVal intRMId As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_UpdateLibraryRate_GetLowestLabourRate", SQLHelper.Param("@LabourNo", intLabourNo), SQLHelper.Param("@FromDate", dtFromDate),
                                             SQLHelper.Param("@ToDate", dtToDate), SQLHelper.Param("@RMId", intRMId))
    End Function

    Public Function GetHighestLabourRate(ByVal intLabourNo As Integer, ByVal dtFromDate As Date, ByVal dtToDate As Date, ByVal intRMId As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_UpdateLibraryRate_GetHighestLabourRate", SQLHelper.Param("@LabourNo", intLabourNo), SQLHelper.Param("@FromDate", dtFromDate),
                                             SQLHelper.Param("@ToDate", dtToDate), SQLHelper.Param("@RMId", intRMId))
    End Function

    ''' <summary>
    ''' The rate comes before the labour number here, and the same rate-then-number order holds in
    ''' UpdateMaterialRateMaster.
    ''' </summary>
    Public Function UpdateLabourRateMaster(ByVal decLabourRate As Decimal, ByVal intLabourNo As Integer) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_UpdateLibraryRate_UpdateLabourRateMaster", SQLHelper.Param("@LabourRate", decLabourRate), SQLHelper.Param("@LabourNo", intLabourNo))
    End Function

    Public Function UpdateMaterialRateMaster(ByVal decMaterialRate As Decimal, ByVal intMaterialNo As Integer) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_UpdateLibraryRate_UpdateMaterialRateMaster", SQLHelper.Param("@MaterialRate", decMaterialRate), SQLHelper.Param("@MaterialNo", intMaterialNo))
    End Function

    ''' <summary>
    ''' Takes the same user and company name pair that MatLabLibRateInsert reads from list positions
    ''' 8 and 9.
    ''' </summary>
    Public Function MatLabLibRateDelete(ByVal User_Name As String, ByVal Comp_Name As String) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_UpdateLibraryRate_MatLabLibRateDelete", SQLHelper.Param("@UserName", User_Name), SQLHelper.Param("@CompName", Comp_Name))
    End Function

    ''' <summary>
    ''' arrList must hold at least ten items in this fixed order: 0 LibNo, 1 ItemNo, 2 Name, 3
    ''' LatestRate, 4 LowestRate, 5 HighestRate, 6 LibraryRate, 7 SelectedRate, 8 UserName, 9
    ''' CompName. A list of nine throws ArgumentOutOfRangeException at index 9, and items past index
    ''' 9 are ignored. Values go as Object, typed however the caller stored them.
    ''' </summary>
    Public Function MatLabLibRateInsert(ByVal arrList As ArrayList) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_UpdateLibraryRate_MatLabLibRateInsert", SQLHelper.Param("@LibNo", arrList(0)), SQLHelper.Param("@ItemNo", arrList(1)),
                                           SQLHelper.Param("@Name", arrList(2)), SQLHelper.Param("@LatestRate", arrList(3)), SQLHelper.Param("@LowestRate", arrList(4)),
                                           SQLHelper.Param("@HighestRate", arrList(5)), SQLHelper.Param("@LibraryRate", arrList(6)), SQLHelper.Param("@SelectedRate", arrList(7)),
                                           SQLHelper.Param("@UserName", arrList(8)), SQLHelper.Param("@CompName", arrList(9)))
    End Function
End Class
