Imports System.Data

Public Class TaskLibraryDL
    ''' <summary>
    ''' Each instance creates its own helper, and every library procedure runs through it.
    ''' </summary>
    Private objSQLHelper As New SQLHelper

    ''' <summary>
    ''' Rows are filtered by library and by parent task number.
    ''' </summary>
    Public Function GetTaskListFromTaskLibrary(ByVal intLibNo As Integer, ByVal intParentTaskNo As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_TaskLibrary_GetTaskListFromTaskLibrary", SQLHelper.Param("@LibNo", intLibNo), SQLHelper.Param("@ParentTaskNo", intParentTaskNo))
    End Function

    ''' <summary>
    ''' The material, equipment, QC and labour lookups all take a task and a library number. Here QC
    ''' is keyed by library too, unlike TaskDL's QC lookup.
    ''' </summary>
    Public Function GetMaterialRequirementFromTaskLibrary(ByVal intTaskNo As Integer, ByVal intLibraryNo As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_TaskLibrary_GetMaterialRequirementFromTaskLibrary", SQLHelper.Param("@TaskNo", intTaskNo), SQLHelper.Param("@LibNo", intLibraryNo))
    End Function

    ''' <summary>
    ''' This uses the same task-plus-library pair as the material lookup.
    ''' </summary>
    Public Function GetEquipmentRequirementFromTaskLibrary(ByVal intTaskNo As Integer, ByVal intLibraryNo As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_TaskLibrary_GetEquipmentRequirementFromTaskLibrary", SQLHelper.Param("@TaskNo", intTaskNo), SQLHelper.Param("@LibNo", intLibraryNo))
    End Function

    Public Function GetQCRequirementFromTaskLibrary(ByVal intTaskNo As Integer, ByVal intLibraryNo As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_TaskLibrary_GetQCRequirementFromTaskLibrary", SQLHelper.Param("@TaskNo", intTaskNo), SQLHelper.Param("@LibNo", intLibraryNo))
    End Function

    ''' <summary>
    ''' This uses the same task-plus-library pair as the other requirement lookups.
    ''' </summary>
    Public Function GetLabourRequirementFromTaskLibrary(ByVal intTaskNo As Integer, ByVal intLibraryNo As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_TaskLibrary_GetLabourRequirementFromTaskLibrary", SQLHelper.Param("@TaskNo", intTaskNo), SQLHelper.Param("@LibNo", intLibraryNo))
    End Function

    Public Function GetTaskLibrary(ByVal intLibTaskNo As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_TaskLibrary_GetTaskLibrary", SQLHelper.Param("@LibTaskNo", intLibTaskNo))
    End Function

    Public Function GetLinkages(ByVal intName As Integer, ByVal intNo As Integer, ByVal intLibNo As Integer, ByVal intTaskNo As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_TaskLibrary_GetLinkages", SQLHelper.Param("@Name", intName), SQLHelper.Param("@No", intNo), SQLHelper.Param("@LibNo", intLibNo),
                                             SQLHelper.Param("@TaskNo", intTaskNo))
    End Function

    Public Function GetUnit(ByVal intLibNo As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_TaskLibrary_GetUnit", SQLHelper.Param("@LibNo", intLibNo))
    End Function

    ''' <summary>
    ''' The category id and library number are sent unchanged.
    ''' </summary>
    Public Function GetTaskLibrarCategories(ByVal intCatId As Integer, ByVal LibNo As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_TaskLibrary_GetTaskLibrarCategories", SQLHelper.Param("@CatId", intCatId), SQLHelper.Param("@LibNo", LibNo))
    End Function

    Public Function TaskLibInsert(ByVal strTaskName As String, ByVal decTimeUnitVol As Decimal, ByVal intUnitNo As Integer, ByVal intLibParentNo As Integer, ByVal intLibChildNo As Integer, ByVal intCategoryCode As Integer,
                                  ByVal intMinQty As Integer, ByVal intLibNo As Integer, ByVal intTaskType As Integer, ByVal intLibTaskNo As Integer, ByVal UserName As String, ByVal Specificationas As String) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_TaskLibrary_TaskLibInsert", SQLHelper.Param("@TaskName", strTaskName), SQLHelper.Param("@TimeUnitVol", decTimeUnitVol),
                                           SQLHelper.Param("@UnitNo", intUnitNo), SQLHelper.Param("@LibParentNo", intLibParentNo), SQLHelper.Param("@LibChildNo", intLibChildNo),
                                           SQLHelper.Param("@CategoryCode", intCategoryCode), SQLHelper.Param("@MinQty", intMinQty), SQLHelper.Param("@LibNo", intLibNo),
                                           SQLHelper.Param("@TaskType", intTaskType), SQLHelper.Param("@LibTaskNo", intLibTaskNo), SQLHelper.Param("@UserName", UserName),
                                           SQLHelper.Param("@Specification", Specificationas))
    End Function

    ''' <summary>
    ''' A library task is identified by the library number plus the task number.
    ''' </summary>
    Public Function TaskLibDelete(ByVal intLibNo As Integer, ByVal intTaskNo As Integer, ByVal UserName As String) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_TaskLibrary_TaskLibDelete", SQLHelper.Param("@LibNo", intLibNo), SQLHelper.Param("@TaskNo", intTaskNo), SQLHelper.Param("@UserName", UserName))
    End Function

    ''' <summary>
    ''' Two category codes are sent. Time-unit volume, child number, task type and specification are
    ''' not, so this call cannot change them.
    ''' </summary>
    Public Function TaskLibUpdate(ByVal strTaskName As String, ByVal intUnitNo As Integer, ByVal intLibParentNo As Integer, ByVal intCategoryCode As Integer, ByVal intMinQty As Integer, ByVal intLibNo As Integer,
                                  ByVal intCategoryCode2 As Integer, ByVal intLibTaskNo As Integer, ByVal UserName As String) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_TaskLibrary_TaskLibUpdate", SQLHelper.Param("@TaskName", strTaskName), SQLHelper.Param("@UnitNo", intUnitNo),
                                           SQLHelper.Param("@LibParentNo", intLibParentNo), SQLHelper.Param("@CategoryCode", intCategoryCode), SQLHelper.Param("@MinQty", intMinQty),
                                           SQLHelper.Param("@LibNo", intLibNo), SQLHelper.Param("@CategoryCode2", intCategoryCode2), SQLHelper.Param("@LibTaskNo", intLibTaskNo),
                                           SQLHelper.Param("@UserName", UserName))
    End Function

    ''' <summary>
    ''' Insert and update take identical arguments and differ only in the procedure. The quantity
    ''' per unit volume is a Decimal.
    ''' </summary>
    Public Function LinkageInsert(ByVal intName As Integer, ByVal intLibNo As Integer, ByVal intTaskNo As Integer, ByVal intNo As Integer, ByVal decQtyUnitVol As Decimal, ByVal UserName As String, ByVal Specification As String) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_TaskLibrary_LinkageInsert", SQLHelper.Param("@Name", intName), SQLHelper.Param("@LibNo", intLibNo), SQLHelper.Param("@TaskNo", intTaskNo),
                                           SQLHelper.Param("@No", intNo), SQLHelper.Param("@QtyUnitVol", decQtyUnitVol), SQLHelper.Param("@UserName", UserName),
                                           SQLHelper.Param("@Specification", Specification))
    End Function

    ''' <summary>
    ''' This uses the same argument list as LinkageInsert, so a linkage is identified by name,
    ''' library, task and number.
    ''' </summary>
    Public Function LinkageUpdate(ByVal intName As Integer, ByVal intLibNo As Integer, ByVal intTaskNo As Integer, ByVal intNo As Integer, ByVal decQtyUnitVol As Decimal, ByVal UserName As String, ByVal Specification As String) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_TaskLibrary_LinkageUpdate", SQLHelper.Param("@Name", intName), SQLHelper.Param("@LibNo", intLibNo), SQLHelper.Param("@TaskNo", intTaskNo),
                                           SQLHelper.Param("@No", intNo), SQLHelper.Param("@QtyUnitVol", decQtyUnitVol), SQLHelper.Param("@UserName", UserName),
                                           SQLHelper.Param("@Specification", Specification))
    End Function

    Public Function LinkageDelete(ByVal intName As Integer, ByVal intLibNo As Integer, ByVal intTaskNo As Integer, ByVal intNameNo As Integer, ByVal UserName As String) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_TaskLibrary_LinkageDelete", SQLHelper.Param("@Name", intName), SQLHelper.Param("@LibNo", intLibNo), SQLHelper.Param("@TaskNo", intTaskNo),
                                           SQLHelper.Param("@No", intNameNo), SQLHelper.Param("@UserName", UserName))
    End Function

    ''' <summary>
    ''' A QC link is identified by library, library task and QC library id. Insert and delete send
    ''' the same four values.
    ''' </summary>
    Public Function QCLinkageInsert(ByVal intLibNo As Integer, ByVal intLibTaskNo As Integer, ByVal intQCLibId As Integer, ByVal UserName As String) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_TaskLibrary_QCLinkageInsert", SQLHelper.Param("@LibNo", intLibNo), SQLHelper.Param("@LibTaskNo", intLibTaskNo),
                                           SQLHelper.Param("@QCLibId", intQCLibId), SQLHelper.Param("@UserName", UserName))
    End Function

    ''' <summary>
    ''' This sends the same four values as QCLinkageInsert, so deleting needs the same key that
    ''' created the link.
    ''' </summary>
    Public Function QCLinkageDelete(ByVal intLibNo As Integer, ByVal intLibTaskNo As Integer, ByVal intQCLibId As Integer, ByVal UserName As String) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_TaskLibrary_QCLinkageDelete", SQLHelper.Param("@LibNo", intLibNo), SQLHelper.Param("@LibTaskNo", intLibTaskNo),
                                           SQLHelper.Param("@QCLibId", intQCLibId), SQLHelper.Param("@UserName", UserName))
    End Function

    ''' <summary>
    ''' The name check is scoped to one library, so the same name in another library is not found
    ''' here.
    ''' </summary>
    Public Function CheckTaskNameAlreadyExists(ByVal strTaskName As String, ByVal LibNo As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_TaskLibrary_CheckTaskNameAlreadyExists", SQLHelper.Param("@TaskName", strTaskName), SQLHelper.Param("@LibNo", LibNo))
    End Function

    Public Function CheckMaterialInLibrary(ByVal taskNo As Integer, ByVal materialNo As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_TaskLibrary_CheckMaterialInLibrary", SQLHelper.Param("@TaskNo", taskNo), SQLHelper.Param("@MaterialNo", materialNo))
    End Function

    Public Function CheckQualityInLibrary(ByVal taskNo As Integer, ByVal Qc_Id As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_TaskLibrary_CheckQualityInLibrary", SQLHelper.Param("@TaskNo", taskNo), SQLHelper.Param("@QcId", Qc_Id))
    End Function

    Public Function CheckLabourInLibrary(ByVal taskNo As Integer, ByVal labourNo As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_TaskLibrary_CheckLabourInLibrary", SQLHelper.Param("@TaskNo", taskNo), SQLHelper.Param("@LabourNo", labourNo))
    End Function

    ''' <summary>
    ''' Each of these checks pairs a task number with one resource number and returns the
    ''' procedure's rows.
    ''' </summary>
    Public Function CheckEquipmentInLibrary(ByVal taskNo As Integer, ByVal equipNo As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_TaskLibrary_CheckEquipmentInLibrary", SQLHelper.Param("@TaskNo", taskNo), SQLHelper.Param("@EquipNo", equipNo))
    End Function

    Public Function GetTaskLibListDetails(ByVal LibTaskNo As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_TaskLibrary_GetTaskLibListDetails", SQLHelper.Param("@LibTaskNo", LibTaskNo))
    End Function

    ''' <summary>
    ''' Unlike CopyPasteTreeNode, no user name is sent. The source is named by tree id.
    ''' </summary>
    Public Function CutPasteTreeNode(ByVal intDestinationTaskNo As Integer, ByVal strSourceTaskTreeID As String) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_TaskLibrary_CutPasteTreeNode", SQLHelper.Param("@DestinationTaskNo", intDestinationTaskNo), SQLHelper.Param("@SourceTreeId", strSourceTaskTreeID))
    End Function

    ''' <summary>
    ''' The destination is a task number, and the source is a tree id string.
    ''' </summary>
    Public Function CopyPasteTreeNode(ByVal intDestinationTaskNo As Integer, ByVal strSourceTaskTreeID As String, ByVal strUser_Name As String) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_TaskLibrary_CopyPasteTreeNode", SQLHelper.Param("@DestinationTaskNo", intDestinationTaskNo), SQLHelper.Param("@SourceTreeId", strSourceTaskTreeID),
                                           SQLHelper.Param("@UserName", strUser_Name))
    End Function

    ''' <summary>
    ''' Only the library number is sent, so the procedure works on that whole library.
    ''' </summary>
    Public Function RegenerateTaskLibTreeId(ByVal intLibNo As Integer) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_TaskLibrary_RegenerateTaskLibTreeId", SQLHelper.Param("@LibNo", intLibNo))
    End Function
End Class
