Imports System.Collections.Generic
Imports System.Data
Imports HighriseEntityFramework

Public Class EquipmentLibraryDL
    ''' <summary>
    ''' One SQLHelper is created with each EquipmentLibraryDL and shared by every method below. Each
    ''' method is a single call that names a stored procedure and passes its parameters, so the
    ''' class holds no other state between calls.
    ''' </summary>
    Private objSQLHelper As New SQLHelper

    Public Function GetEquipmentsFromLibrary(ByVal intLibraryNo As Integer, ByVal intParentNodeNo As Integer) As DataTable
        ' The library number and the parent node number both go to the procedure as integers. The
        ' caller picks the node, and this method returns whatever table ExecuteDataTable builds
        ' from the result without looking at the rows.
        Return objSQLHelper.ExecuteDataTable("SP_Web_EquipmentLibrary_GetEquipmentsFromLibrary", SQLHelper.Param("@LibraryNo", intLibraryNo), SQLHelper.Param("@ParentNodeNo", intParentNodeNo))
    End Function

    Public Function GetEquipmentDetailsFromLibrary(ByVal intEquipNo As Integer) As DataTable
        ' Only the equipment number is sent, so the procedure alone decides which columns describe
        ' the item. The page then reads the returned table by those column names.
        Return objSQLHelper.ExecuteDataTable("SP_Web_EquipmentLibrary_GetEquipmentDetailsFromLibrary", SQLHelper.Param("@EquipNo", intEquipNo))
    End Function

    Public Function GetEquipmentUnits(ByVal intLibraryNo As Integer) As DataTable
        ' The units come back per library, so the same equipment page can get different unit lists
        ' when intLibraryNo changes.
        Return objSQLHelper.ExecuteDataTable("SP_Web_EquipmentLibrary_GetEquipmentUnits", SQLHelper.Param("@LibraryNo", intLibraryNo))
    End Function

    Public Function CheckEquipmentAlreadyExists(ByVal strEquipName As String, ByVal GUID As Integer) As DataTable
        ' The answer is a DataTable, not a Boolean, so the caller decides whether the name exists
        ' by checking the returned rows. GUID is passed as an Integer, as typed here.
        Return objSQLHelper.ExecuteDataTable("SP_Web_EquipmentLibrary_CheckEquipmentAlreadyExists", SQLHelper.Param("@EquipName", strEquipName), SQLHelper.Param("@GUID", GUID))
    End Function

    ''' <summary>
    ''' The output parameters are named without "@" so that the keys read "NewEquipID" and
    ''' "NewTreeId", as the page reads them (SqlClient adds the "@" on the wire).
    ''' </summary>
    Public Function AddEquipmentDetails(ByVal objEquipment As EquipmentLibrary, ByVal UserName As String) As Dictionary(Of String, Object)
        ' The thirteen input fields here match the update below one for one, except that the
        ' update also sends @EquipNo. A field added to EquipmentLibrary must therefore be added to
        ' both calls. The string output has room for 200 characters, so a longer tree id would not
        ' fit in it.
        Return objSQLHelper.ExecuteOutput("SP_Web_EquipmentLibrary_AddEquipmentDetails", SQLHelper.Param("@EquipName", objEquipment.EquipName), SQLHelper.Param("@EquipTypeNo", objEquipment.EquipTypeNo),
                                          SQLHelper.Param("@LibChildNo", objEquipment.LibChildNo), SQLHelper.Param("@MinimumQty", objEquipment.MinimumQty), SQLHelper.Param("@LibNo", objEquipment.LibNo),
                                          SQLHelper.Param("@EquipCost", objEquipment.EquipCost), SQLHelper.Param("@RunCost", objEquipment.RunCost), SQLHelper.Param("@HiredCost", objEquipment.Hired_Cost),
                                          SQLHelper.Param("@UnitNo", objEquipment.Unit_No), SQLHelper.Param("@HiredCostBasic", objEquipment.HiredCost_Basic),
                                          SQLHelper.Param("@TaxSchemeId", objEquipment.Tax_Scheme_Id), SQLHelper.Param("@TaxAmt", objEquipment.Tax_Amt), SQLHelper.Param("@UserName", UserName),
                                          SQLHelper.OutParam("NewEquipID", SqlDbType.Int), SQLHelper.OutParam("NewTreeId", SqlDbType.VarChar, 200))
    End Function

    Public Function UpdateEquipmentLibrary(ByVal objEquipment As EquipmentLibrary, ByVal UserName As String) As Integer
        ' This call sends the same field set as AddEquipmentDetails plus @EquipNo to pick the row,
        ' and it has no output parameters. The Integer it returns is whatever ExecuteInteger
        ' yields, which callers must test for themselves.
        Return objSQLHelper.ExecuteInteger("SP_Web_EquipmentLibrary_UpdateEquipmentLibrary", SQLHelper.Param("@EquipNo", objEquipment.EquipNo), SQLHelper.Param("@EquipName", objEquipment.EquipName),
                                           SQLHelper.Param("@EquipTypeNo", objEquipment.EquipTypeNo), SQLHelper.Param("@LibChildNo", objEquipment.LibChildNo),
                                           SQLHelper.Param("@MinimumQty", objEquipment.MinimumQty), SQLHelper.Param("@LibNo", objEquipment.LibNo), SQLHelper.Param("@EquipCost", objEquipment.EquipCost),
                                           SQLHelper.Param("@RunCost", objEquipment.RunCost), SQLHelper.Param("@HiredCost", objEquipment.Hired_Cost), SQLHelper.Param("@UnitNo", objEquipment.Unit_No),
                                           SQLHelper.Param("@HiredCostBasic", objEquipment.HiredCost_Basic), SQLHelper.Param("@TaxSchemeId", objEquipment.Tax_Scheme_Id),
                                           SQLHelper.Param("@TaxAmt", objEquipment.Tax_Amt), SQLHelper.Param("@UserName", UserName))
    End Function

    Public Function DeleteEquipmentDetails(ByVal intEquipNo As Integer, ByVal UserName As String) As Integer
        ' The user name is sent with the equipment number, so the procedure gets the acting user
        ' for the delete as well as the item.
        Return objSQLHelper.ExecuteInteger("SP_Web_EquipmentLibrary_DeleteEquipmentDetails", SQLHelper.Param("@EquipNo", intEquipNo), SQLHelper.Param("@UserName", UserName))
    End Function

    Public Function CutPasteTreeNode(ByVal intDestinationNo As Integer, ByVal strSourceTreeID As String, ByVal intToLibraryNo As Integer, ByVal UserName As String) As Integer
        ' The node to move is named by its string tree id, while the destination is an integer
        ' number plus the target library. The caller therefore mixes two kinds of key and must
        ' pass both from the same tree.
        Return objSQLHelper.ExecuteInteger("SP_Web_EquipmentLibrary_CutPasteTreeNode", SQLHelper.Param("@DestinationNo", intDestinationNo), SQLHelper.Param("@SourceTreeId", strSourceTreeID),
                                           SQLHelper.Param("@ToLibraryNo", intToLibraryNo), SQLHelper.Param("@UserName", UserName))
    End Function

End Class
