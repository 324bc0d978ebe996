Imports System.Data
Imports System.Data.SqlClient
Imports System.Linq
Imports HighriseEntityFramework

Public Class MaterialLibraryDL
    ''' <summary>
    ''' Each instance owns its SQLHelper. All saves share the parameter list built by MaterialParams
    ''' below.
    ''' </summary>
    Private objSQLHelper As New SQLHelper

    ''' <summary>
    ''' The material fields the library page sets before a save, the user name and any extra parameters.
    ''' </summary>
    Private Function MaterialParams(ByVal obj As MaterialLibrary, ByVal UserName As String, ByVal ParamArray arrExtra() As SqlParameter) As SqlParameter()
        ' Builds 30 named parameters in a fixed order from the MaterialLibrary object and the user
        ' name, mapping properties to names by hand (for example obj.Mcat3Id to @MCat3Id). Each
        ' save procedure below receives all 30, so adding a field here adds it to every one of
        ' those calls.
        Dim arrParameters() As SqlParameter = {SQLHelper.Param("@LibraryNo", obj.LibraryNo), SQLHelper.Param("@MaterialNo", obj.MaterialNo),
            SQLHelper.Param("@MaterialName", obj.MaterialName), SQLHelper.Param("@TypeNo", obj.TypeNo), SQLHelper.Param("@LibChildPresent", obj.Librarychildpresent),
            SQLHelper.Param("@UnitTechnical", obj.UnitTechnical), SQLHelper.Param("@Price", obj.Price), SQLHelper.Param("@TransportCharges", obj.TransportCharges),
            SQLHelper.Param("@SmallOrdQty", obj.SmallOrdQty), SQLHelper.Param("@PayPeriod", obj.PayPeriod), SQLHelper.Param("@MCat1Id", obj.MCat1Id),
            SQLHelper.Param("@MCat2Id", obj.MCat2Id), SQLHelper.Param("@MCat3Id", obj.Mcat3Id), SQLHelper.Param("@MCat4Id", obj.Mcat4Id), SQLHelper.Param("@MCat5Id", obj.Mcat5Id),
            SQLHelper.Param("@MasterNo", obj.MasterNo), SQLHelper.Param("@Mode", obj.Mode), SQLHelper.Param("@MaterialLife", obj.MaterialLife),
            SQLHelper.Param("@LotControl", obj.LotControl), SQLHelper.Param("@CompetitiveBids", obj.CompetitiveBids), SQLHelper.Param("@ReconciliationFreq", obj.ReconciliationFreq),
            SQLHelper.Param("@QACertRequired", obj.QACertRequired), SQLHelper.Param("@InspectionRequired", obj.InspectionRequired), SQLHelper.Param("@QAProcedures", obj.QAProcedures),
            SQLHelper.Param("@IsHazardous", obj.IsHazardous), SQLHelper.Param("@TreeId", obj.TreeId), SQLHelper.Param("@PriceBasic", obj.Price_Basic),
            SQLHelper.Param("@TaxSchemeId", obj.Tax_Scheme_Id), SQLHelper.Param("@TaxAmt", obj.Tax_Amt), SQLHelper.Param("@UserName", UserName)}
        ' Appends any extra parameters after the fixed 30. With no extras the ParamArray is empty
        ' and the result is just the 30; MaterialMasterInsert adds @GUID for 31.
        Return arrParameters.Concat(arrExtra).ToArray()
    End Function

    Public Function MaterialMasterInsert(ByVal obj As MaterialLibrary, ByVal UserName As String, ByVal GUID As Integer) As Integer
        ' The only save that adds a GUID to the shared material parameters.
        Return objSQLHelper.ExecuteInteger("SP_Web_MaterialLibrary_MaterialMasterInsert", MaterialParams(obj, UserName, SQLHelper.Param("@GUID", GUID)))
    End Function

    Public Function OtherMaterialMasterUpdate(ByVal obj As MaterialLibrary, ByVal UserName As String) As Integer
        ' Same 30 parameters as the other saves, sent to the other-material update procedure.
        Return objSQLHelper.ExecuteInteger("SP_Web_MaterialLibrary_OtherMaterialMasterUpdate", MaterialParams(obj, UserName))
    End Function

    ''' <summary>
    ''' Item 0 is the new Material_No, item 1 its Tree_Id.
    ''' </summary>
    Public Function MaterialLibraryInsert(ByVal obj As MaterialLibrary, ByVal UserName As String) As List(Of String)
        ' Uses ExecuteDataTable instead of ExecuteInteger because the procedure reports two keys
        ' for the new row, not one number.
        Dim dtResult As DataTable = objSQLHelper.ExecuteDataTable("SP_Web_MaterialLibrary_MaterialLibraryInsert", MaterialParams(obj, UserName))
        ' Reads only the first row, so extra rows are ignored. An empty result throws
        ' IndexOutOfRangeException, and the columns must be named Material_No and Tree_Id.
        Return New List(Of String) From {dtResult.Rows(0)("Material_No").ToString(), dtResult.Rows(0)("Tree_Id").ToString()}
    End Function

    Public Function MaterialLibraryDelete(ByVal intMaterialNo As Integer) As Integer
        ' Deletes by material number alone. CheckMaterialIsUsed is a separate call.
        Return objSQLHelper.ExecuteInteger("SP_Web_MaterialLibrary_MaterialLibraryDelete", SQLHelper.Param("@MaterialNo", intMaterialNo))
    End Function

    Public Function MaterialMasterUpdate(ByVal obj As MaterialLibrary, ByVal UserName As String) As Integer
        ' Same 30 parameters, sent to the master update procedure.
        Return objSQLHelper.ExecuteInteger("SP_Web_MaterialLibrary_MaterialMasterUpdate", MaterialParams(obj, UserName))
    End Function

    Public Function MaterialLibraryUpdate(ByVal obj As MaterialLibrary, ByVal UserName As String) As Integer
        ' Same 30 parameters, sent to the library update procedure.
        Return objSQLHelper.ExecuteInteger("SP_Web_MaterialLibrary_MaterialLibraryUpdate", MaterialParams(obj, UserName))
    End Function

    Public Function GetMaterialDetails(ByVal intMaterialNo As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_MaterialLibrary_GetMaterialDetails", SQLHelper.Param("@MaterialNo", intMaterialNo))
    End Function

    Public Function GetMaterialLibraryDetails(ByVal intMaterialNo As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_MaterialLibrary_GetMaterialLibraryDetails", SQLHelper.Param("@MaterialNo", intMaterialNo))
    End Function

    Public Function GetMaterialListLibraryWise(ByVal intLibraryNo As Integer, ByVal intTypeNo As Integer) As DataTable
        ' Filters by library and type.
        Return objSQLHelper.ExecuteDataTable("SP_Web_MaterialLibrary_GetMaterialListLibraryWise", SQLHelper.Param("@LibraryNo", intLibraryNo), SQLHelper.Param("@TypeNo", intTypeNo))
    End Function

    Public Function GetMaterialListMasterWise(ByVal intTypeNo As Integer, ByVal GUID As Integer) As DataTable
        ' GetMaterialListMasterWise filters by type and GUID, not by library.
        Return objSQLHelper.ExecuteDataTable("SP_Web_MaterialLibrary_GetMaterialListMasterWise", SQLHelper.Param("@TypeNo", intTypeNo), SQLHelper.Param("@GUID", GUID))
    End Function

    Public Function GetMaterialMasterData(ByVal intLibraryNo As Integer, ByVal GUID As Integer) As DataSet
        ' Returns every result set for the library as one DataSet.
        Return objSQLHelper.ExecuteDataset("SP_Web_MaterialLibrary_GetMaterialMasterData", SQLHelper.Param("@LibraryNo", intLibraryNo), SQLHelper.Param("@GUID", GUID))
    End Function

    Public Function CheckMaterialIsUsed(ByVal intMaterialNo As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_MaterialLibrary_CheckMaterialIsUsed", SQLHelper.Param("@MaterialNo", intMaterialNo))
    End Function

    Public Function CheckMaterialAlreadyExists(ByVal strMaterialName As String, ByVal material_no As Integer, ByVal GUID As Integer, ByVal Lib_No As Integer) As DataTable
        ' Sends the name together with the material number, GUID and library number, so the
        ' procedure can compare the name within that scope.
        Return objSQLHelper.ExecuteDataTable("SP_Web_MaterialLibrary_CheckMaterialAlreadyExists", SQLHelper.Param("@MaterialName", strMaterialName), SQLHelper.Param("@MaterialNo", material_no),
                                             SQLHelper.Param("@GUID", GUID), SQLHelper.Param("@LibraryNo", Lib_No))
    End Function

    Public Function CutPasteTreeNode(ByVal intDestinationTaskNo As Integer, ByVal strSourceTaskTreeID As String, ByVal intToLibraryNo As Integer) As Integer
        ' The source node is identified by its tree id string, while the destination is a number
        ' sent as @DestinationNo, with the target library as @ToLibraryNo.
        Return objSQLHelper.ExecuteInteger("SP_Web_MaterialLibrary_CutPasteTreeNode", SQLHelper.Param("@DestinationNo", intDestinationTaskNo), SQLHelper.Param("@SourceTreeId", strSourceTaskTreeID),
                                           SQLHelper.Param("@ToLibraryNo", intToLibraryNo))
    End Function

    Public Function MergeMaterialLabourTask(ByVal intMaterialNo As Integer, ByVal NewNo As Integer, ByVal nodetype As String) As Integer
        ' intMaterialNo is sent as @OldNo and NewNo as @NewNo. nodetype is a plain string the
        ' procedure reads.
        Return objSQLHelper.ExecuteInteger("SP_Web_MaterialLibrary_MergeMaterialLabourTask", SQLHelper.Param("@OldNo", intMaterialNo), SQLHelper.Param("@NewNo", NewNo),
                                           SQLHelper.Param("@NodeType", nodetype))
    End Function
End Class
