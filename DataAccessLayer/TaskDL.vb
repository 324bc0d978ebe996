Imports System.Data
Imports HighriseEntityFramework

Public Class TaskDL
    ''' <summary>
    ''' Every method shares this per-instance helper. The list-building methods further down call
    ''' this class's own DataTable methods, so both paths use this one helper.
    ''' </summary>
    Private objSQLHelper As New SQLHelper

    Public Function GetUnitIDFromTaskLibrary(ByVal intTaskNo As Integer) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_Task_GetUnitIDFromTaskLibrary", SQLHelper.Param("@TaskNo", intTaskNo))
    End Function

    ''' <summary>
    ''' It takes no parameters, so the procedure alone decides the full list.
    ''' </summary>
    Public Function GetEditReasons() As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_Task_GetEditReasons")
    End Function

    Public Function GetTaskIdentification(ByVal intType As Integer, ByVal GUID As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_Task_GetTaskIdentification", SQLHelper.Param("@Type", intType), SQLHelper.Param("@GUID", GUID))
    End Function

    ''' <summary>
    ''' GetUnit_Library depends on this result having Unit_No and Unit_Name columns.
    ''' </summary>
    Public Function GetUnitLibrary(ByVal intLibNo As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_Task_GetUnitLibrary", SQLHelper.Param("@LibNo", intLibNo))
    End Function

    Public Function GetTaskDetails(ByVal intTaskNumber As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_Task_GetTaskDetails", SQLHelper.Param("@TaskNo", intTaskNumber))
    End Function

    Public Function CreateWBSTask(ByVal taskEntity As ProjectTask, ByVal intCopyTaskNo As Integer, ByVal intReasonId As Integer, ByVal strUpdateRemark As String, ByVal strUserName As String, ByVal strCompName As String,
                                  ByVal Id1 As Integer, ByVal Id2 As Integer, ByVal Id3 As Integer, ByVal Id4 As Integer) As Dictionary(Of String, Object)
        ' Inside the With block each dotted name reads a property of taskEntity. A Nothing entity
        ' therefore fails on the first property read, before the procedure is called.
        With taskEntity
            Return objSQLHelper.ExecuteOutput("SP_Web_Task_CreateWBSTask", SQLHelper.Param("@ProjNo", .Projno), SQLHelper.Param("@Parent", .Parent), SQLHelper.Param("@TaskName", .tasknm),
                                              SQLHelper.Param("@Task_Type", .Task_Type), SQLHelper.Param("@LibTaskNo", .LibTaskNo), SQLHelper.Param("@Unit_Code", .unit_code),
                                              SQLHelper.Param("@VolOfWork", .VolOfWork), SQLHelper.Param("@Unit_CodeLab", .unit_codelab), SQLHelper.Param("@VolOfWorkLab", .VolOfWorkLab),
                                              SQLHelper.Param("@Built_Up", .Built_Up), SQLHelper.Param("@CopyTaskNo", intCopyTaskNo), SQLHelper.Param("@ReasonId", intReasonId),
                                              SQLHelper.Param("@UpdateRemark", strUpdateRemark), SQLHelper.Param("@UserName", strUserName), SQLHelper.Param("@CompName", strCompName),
                                              SQLHelper.Param("@Identification1", Id1), SQLHelper.Param("@Identification2", Id2), SQLHelper.Param("@Identification3", Id3),
                                              SQLHelper.Param("@Identification4", Id4), SQLHelper.OutParam("@TaskNo", SqlDbType.Int))
        End With
    End Function

    Public Function UpdateWBSTask(ByVal taskEntity As ProjectTask, ByVal intCopyTaskNo As Integer, ByVal intReasonId As Integer, ByVal strUpdateRemark As String, ByVal strUserName As String, ByVal strCompName As String,
                                  ByVal intIdentification1 As Integer, ByVal intIdentification2 As Integer, ByVal intIdentification3 As Integer, ByVal intIdentification4 As Integer) As Dictionary(Of String, Object)
        ' The properties below are read from taskEntity, so it must not be Nothing.
        With taskEntity
            Return objSQLHelper.ExecuteOutput("SP_Web_Task_UpdateWBSTask", SQLHelper.Param("@TaskNo", .TaskNo), SQLHelper.Param("@TaskName", .tasknm),
                                              SQLHelper.Param("@Task_Type", .Task_Type), SQLHelper.Param("@LibTaskNo", .LibTaskNo), SQLHelper.Param("@Unit_Code", .unit_code),
                                              SQLHelper.Param("@VolOfWork", .VolOfWork), SQLHelper.Param("@Unit_CodeLab", .unit_codelab), SQLHelper.Param("@VolOfWorkLab", .VolOfWorkLab),
                                              SQLHelper.Param("@Built_Up", .Built_Up), SQLHelper.Param("@CopyTaskNo", intCopyTaskNo), SQLHelper.Param("@ReasonId", intReasonId),
                                              SQLHelper.Param("@UpdateRemark", strUpdateRemark), SQLHelper.Param("@UserName", strUserName), SQLHelper.Param("@CompName", strCompName),
                                              SQLHelper.Param("@Identification1", intIdentification1), SQLHelper.Param("@Identification2", intIdentification2),
                                              SQLHelper.Param("@Identification3", intIdentification3), SQLHelper.Param("@Identification4", intIdentification4),
                                              SQLHelper.OutParam("@Result", SqlDbType.Int))
        End With
    End Function

    ''' <summary>
    ''' Only the name and user are sent. The task number here is a Long, while most other task
    ''' methods in this class take an Integer.
    ''' </summary>
    Public Function UpdateWBSTaskName(ByVal tasknm As String, ByVal TaskNo As Long, ByVal UserName As String) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_Task_UpdateWBSTaskName", SQLHelper.Param("@TaskName", tasknm), SQLHelper.Param("@TaskNo", TaskNo), SQLHelper.Param("@UserName", UserName))
    End Function

    ''' <summary>
    ''' The user name is passed along with the task number being deleted.
    ''' </summary>
    Public Function DeleteWBSTask(ByVal intTaskNo As Integer, ByVal UserName As String) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_Task_DeleteWBSTask", SQLHelper.Param("@TaskNo", intTaskNo), SQLHelper.Param("@UserName", UserName))
    End Function

    ''' <summary>
    ''' Rows are filtered by project and by the parent task number supplied.
    ''' </summary>
    Public Function GetTaskListFromTaskTbl(ByVal intProjectNo As Integer, ByVal intParentTaskNo As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_Task_GetTaskListFromTaskTbl", SQLHelper.Param("@ProjectNo", intProjectNo), SQLHelper.Param("@ParentTaskNo", intParentTaskNo))
    End Function

    ''' <summary>
    ''' The labour, material and equipment lookups each pair a task with a library number. The QC
    ''' lookup below takes only the task number.
    ''' </summary>
    Public Function GetLabourRequirementForTaskAndLibrary(ByVal intTaskNo As Integer, ByVal intLibraryNo As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_Task_GetLabourRequirementForTaskAndLibrary", SQLHelper.Param("@TaskNo", intTaskNo), SQLHelper.Param("@LibNo", intLibraryNo))
    End Function

    Public Function GetMaterialRequirementForTaskAndLibrary(ByVal intTaskNo As Integer, ByVal intLibraryNo As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_Task_GetMaterialRequirementForTaskAndLibrary", SQLHelper.Param("@TaskNo", intTaskNo), SQLHelper.Param("@LibNo", intLibraryNo))
    End Function

    Public Function GetDependencies(ByVal intTaskNo As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_Task_GetDependencies", SQLHelper.Param("@TaskNo", intTaskNo))
    End Function

    ''' <summary>
    ''' This uses the same task-plus-library pair as the labour and material lookups.
    ''' </summary>
    Public Function GetEquipmentRequirementForTaskAndLibrary(ByVal intTaskNo As Integer, ByVal intLibraryNo As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_Task_GetEquipmentRequirementForTaskAndLibrary", SQLHelper.Param("@TaskNo", intTaskNo), SQLHelper.Param("@LibNo", intLibraryNo))
    End Function

    ''' <summary>
    ''' Unlike the three requirement lookups above, no library number is sent.
    ''' </summary>
    Public Function GetQCRequirementForTask(ByVal intTaskNo As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_Task_GetQCRequirementForTask", SQLHelper.Param("@TaskNo", intTaskNo))
    End Function

    ''' <summary>
    ''' The procedure is narrowed to one material within the task.
    ''' </summary>
    Public Function GetRequisitionsForTaskAndMaterial(ByVal intTaskNo As Integer, ByVal intMaterialNo As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_Task_GetRequisitionsForTaskAndMaterial", SQLHelper.Param("@TaskNo", intTaskNo), SQLHelper.Param("@MaterialNo", intMaterialNo))
    End Function

    ''' <summary>
    ''' The procedure is narrowed to one labour number within the task.
    ''' </summary>
    Public Function GetWorkOrdersForTaskAndLabour(ByVal intTaskNo As Integer, ByVal intLabourNo As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_Task_GetWorkOrdersForTaskAndLabour", SQLHelper.Param("@TaskNo", intTaskNo), SQLHelper.Param("@LabourNo", intLabourNo))
    End Function

    ''' <summary>
    ''' The GUID goes along with the project number, so the result depends on both values.
    ''' </summary>
    Public Function GetLibraryNoForProject(ByVal intProjectNo As Integer, ByVal intGuid As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_Task_GetLibraryNoForProject", SQLHelper.Param("@ProjectNo", intProjectNo), SQLHelper.Param("@GUID", intGuid))
    End Function

    ''' <summary>
    ''' The date is supplied by the caller, not taken from the clock here, and it is sent with the
    ''' user name.
    ''' </summary>
    Public Function UpdateTaskStatus(ByVal intTaskNo As Integer, ByVal intNewTaskStatus As Integer, ByVal dtDate As Date, ByVal UserName As String) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_Task_UpdateTaskStatus", SQLHelper.Param("@TaskNo", intTaskNo), SQLHelper.Param("@NewTaskStatus", intNewTaskStatus),
                                           SQLHelper.Param("@Date", dtDate), SQLHelper.Param("@UserName", UserName))
    End Function

    ''' <summary>
    ''' The status comes back as the integer that ExecuteInteger returns for the procedure.
    ''' </summary>
    Public Function GetTaskStatus(ByVal intTaskNo As Integer) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_Task_GetTaskStatus", SQLHelper.Param("@TaskNo", intTaskNo))
    End Function

    ''' <summary>
    ''' The start-date and finish-date lists take identical arguments and differ only in the
    ''' procedure called. Both return a DataSet, so paging details may arrive as an extra table.
    ''' </summary>
    Public Function GetStartDateWiseTasks(ByVal intProjectNo As Integer, ByVal intPageIndex As Integer, ByVal intPageSize As Integer) As DataSet
        Return objSQLHelper.ExecuteDataset("SP_Web_Task_GetStartDateWiseTasks", SQLHelper.Param("@ProjectNo", intProjectNo), SQLHelper.Param("@PageIndex", intPageIndex),
                                           SQLHelper.Param("@PageSize", intPageSize))
    End Function

    Public Function GetFinishDateWiseTasks(ByVal intProjectNo As Integer, ByVal intPageIndex As Integer, ByVal intPageSize As Integer) As DataSet
        Return objSQLHelper.ExecuteDataset("SP_Web_Task_GetFinishDateWiseTasks", SQLHelper.Param("@ProjectNo", intProjectNo), SQLHelper.Param("@PageIndex", intPageIndex),
                                           SQLHelper.Param("@PageSize", intPageSize))
    End Function

    ''' <summary>
    ''' A copy carries more context than a cut: a destination project, a reason, a copy-with-rate
    ''' flag, a remark and the computer name. The source is named by tree id, not by task number.
    ''' </summary>
    Public Function CopyPasteTask(ByVal intDestinationTaskNo As Integer, ByVal strSourceTaskTreeID As String, ByVal intToProjectNo As Integer, ByVal intReasonID As Integer, ByVal intCopyWithTaskRate As Integer,
                                  ByVal strEditRemark As String, ByVal strUserName As String, ByVal strCompName As String) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_Task_CopyPasteTask", SQLHelper.Param("@DestinationTaskNo", intDestinationTaskNo), SQLHelper.Param("@SourceTreeId", strSourceTaskTreeID),
                                           SQLHelper.Param("@ToProjectNo", intToProjectNo), SQLHelper.Param("@ReasonId", intReasonID), SQLHelper.Param("@CopyWithTaskRate", intCopyWithTaskRate),
                                           SQLHelper.Param("@EditRemark", strEditRemark), SQLHelper.Param("@UserName", strUserName), SQLHelper.Param("@CompName", strCompName))
    End Function

    ''' <summary>
    ''' A cut sends only the destination, the source tree id, the project and the user. It has no
    ''' reason, remark or rate flag, unlike CopyPasteTask.
    ''' </summary>
    Public Function CutPasteTask(ByVal intDestinationTaskNo As Integer, ByVal strSourceTaskTreeID As String, ByVal intProjectNo As Integer, ByVal UserName As String) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_Task_CutPasteTask", SQLHelper.Param("@DestinationTaskNo", intDestinationTaskNo), SQLHelper.Param("@SourceTreeId", strSourceTaskTreeID),
                                           SQLHelper.Param("@ProjectNo", intProjectNo), SQLHelper.Param("@UserName", UserName))
    End Function

    ''' <summary>
    ''' Convert.ToString turns a Nothing or DBNull scalar into an empty string. Callers therefore
    ''' get "" rather than Nothing when the procedure returns no value.
    ''' </summary>
    Public Function MoveUpTask(ByVal intTaskNo As Integer, ByVal intPreviousTaskNo As Integer) As String
        Return Convert.ToString(objSQLHelper.ExecuteScalar("SP_Web_Task_MoveUpTask", SQLHelper.Param("@TaskNo", intTaskNo), SQLHelper.Param("@PreviousTaskNo", intPreviousTaskNo)))
    End Function

    ''' <summary>
    ''' This mirrors MoveUpTask but passes the next task instead of the previous one. A missing
    ''' scalar also becomes "".
    ''' </summary>
    Public Function MoveDownTask(ByVal intTaskNo As Integer, ByVal intNextTaskNo As Integer) As String
        Return Convert.ToString(objSQLHelper.ExecuteScalar("SP_Web_Task_MoveDownTask", SQLHelper.Param("@TaskNo", intTaskNo), SQLHelper.Param("@NextTaskNo", intNextTaskNo)))
    End Function

    ''' <summary>
    ''' The task number and user name are sent, and the new name is worked out inside the procedure.
    ''' </summary>
    Public Function RebuildTaskName(ByVal intTaskNo As Integer, ByVal UserName As String) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_Task_RebuildTaskName", SQLHelper.Param("@TaskNo", intTaskNo), SQLHelper.Param("@UserName", UserName))
    End Function

    ''' <summary>
    ''' With no arguments, the procedure alone decides which tasks' dates it touches.
    ''' </summary>
    Public Function UpdateTaskDates() As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_Task_UpdateTaskDates")
    End Function

    Public Function TaskDetailsForExcel(ByVal sql As String) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_Task_TaskDetailsForExcel", SQLHelper.Param("@Sql", sql))
    End Function

    ''' <summary>
    ''' The four filters go through unchanged; the tree id is sent as a string.
    ''' </summary>
    Public Function GetTaskDetailsForExcelUpdate(ByVal DocType_Id As Integer, ByVal Task_Type As Integer, ByVal Projno As Integer, ByVal Tree_Id As String) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_Task_GetTaskDetailsForExcelUpdate", SQLHelper.Param("@DocType_Id", DocType_Id), SQLHelper.Param("@Task_Type", Task_Type),
                                             SQLHelper.Param("@ProjNo", Projno), SQLHelper.Param("@Tree_Id", Tree_Id))
    End Function

    ''' <summary>
    ''' Only the volumes, labour unit, built-up value and the audit and identification fields are
    ''' written. The name, type and library task that UpdateWBSTask sends are left out, and there is
    ''' no output parameter.
    ''' </summary>
    Public Function UpdateTaskForExcel(ByVal TaskNo As Long, ByVal VolOfWork As Double, ByVal VolOfWorkLab As Double, ByVal unit_codelab As Long, ByVal Built_Up As Double, ByVal intReasonId As Integer,
                                       ByVal strUpdateRemark As String, ByVal strUserName As String, ByVal strCompName As String,
                                       ByVal intIdentification1 As Integer, ByVal intIdentification2 As Integer, ByVal intIdentification3 As Integer, ByVal intIdentification4 As Integer) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_Task_UpdateTaskForExcel", SQLHelper.Param("@TaskNo", TaskNo), SQLHelper.Param("@VolOfWork", VolOfWork), SQLHelper.Param("@VolOfWorkLab", VolOfWorkLab),
                                           SQLHelper.Param("@Unit_CodeLab", unit_codelab), SQLHelper.Param("@Built_Up", Built_Up), SQLHelper.Param("@ReasonId", intReasonId),
                                           SQLHelper.Param("@UpdateRemark", strUpdateRemark), SQLHelper.Param("@UserName", strUserName), SQLHelper.Param("@CompName", strCompName),
                                           SQLHelper.Param("@Identification1", intIdentification1), SQLHelper.Param("@Identification2", intIdentification2),
                                           SQLHelper.Param("@Identification3", intIdentification3), SQLHelper.Param("@Identification4", intIdentification4))
    End Function

    Public Function GetMaterialGroup(ByVal LibNo As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_Task_GetMaterialGroup", SQLHelper.Param("@LibNo", LibNo))
    End Function

    ''' <summary>
    ''' GetMaterial_List depends on this result having Material_No and Mat_Name columns.
    ''' </summary>
    Public Function GetMaterialList(ByVal LibNo As Integer, ByVal materialgroupID As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_Task_GetMaterialList", SQLHelper.Param("@LibNo", LibNo), SQLHelper.Param("@MaterialGroupId", materialgroupID))
    End Function

    ''' <summary>
    ''' Both a store name filter and a GUID are sent with the project number.
    ''' </summary>
    Public Function GetStoreList(ByVal ProjNo As Integer, ByVal StoreName As String, ByVal guid As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_Task_GetStoreList", SQLHelper.Param("@ProjNo", ProjNo), SQLHelper.Param("@StoreName", StoreName), SQLHelper.Param("@GUID", guid))
    End Function

    ''' <summary>
    ''' This turns the rows of GetMaterialList into Material objects. The number is assigned from
    ''' the raw column object, so it relies on late-bound conversion to the property's type. The
    ''' name goes through ToString, so a DBNull name becomes an empty string. An empty table yields
    ''' an empty list, not Nothing.
    ''' </summary>
    Public Function GetMaterial_List(ByVal LibNo As Integer, ByVal materialgroupID As Integer) As List(Of Material)
        Dim lstMaterial As New List(Of Material)
        For Each dr As DataRow In GetMaterialList(LibNo, materialgroupID).Rows
            ' The property names must match the column names exactly, or the DataRow lookup
            ' throws.
            lstMaterial.Add(New Material With {.Material_No = dr("Material_No"), .Mat_Name = dr("Mat_Name").ToString()})
        Next
        Return lstMaterial
    End Function

    ''' <summary>
    ''' This follows the same row-to-object pattern over GetMaterialGroup, reading MatGroup_No and
    ''' MatGroup_Name.
    ''' </summary>
    Public Function GetMaterial_Group(ByVal LibNo As Integer) As List(Of DDl_MatGroup_Data)
        Dim lstGroup As New List(Of DDl_MatGroup_Data)
        For Each dr As DataRow In GetMaterialGroup(LibNo).Rows
            lstGroup.Add(New DDl_MatGroup_Data With {.MatGroup_No = dr("MatGroup_No"), .MatGroup_Name = dr("MatGroup_Name").ToString()})
        Next
        Return lstGroup
    End Function

    ''' <summary>
    ''' This follows the same pattern over GetUnitLibrary, reading Unit_No and Unit_Name. A null
    ''' name becomes "" through ToString.
    ''' </summary>
    Public Function GetUnit_Library(ByVal intLibNo As Integer) As List(Of DDl_MatUnit_Data)
        Dim lstUnit As New List(Of DDl_MatUnit_Data)
        For Each dr As DataRow In GetUnitLibrary(intLibNo).Rows
            lstUnit.Add(New DDl_MatUnit_Data With {.Unit_No = dr("Unit_No"), .Unit_Name = dr("Unit_Name").ToString()})
        Next
        Return lstUnit
    End Function

    ''' <summary>
    ''' This follows the same pattern over GetStoreList, reading Storeid and StoreName.
    ''' </summary>
    Public Function GetStore_List(ByVal ProjNo As Integer, ByVal StoreName As String, ByVal guid As Integer) As List(Of DDl_MatStore_Data)
        Dim lstStore As New List(Of DDl_MatStore_Data)
        For Each dr As DataRow In GetStoreList(ProjNo, StoreName, guid).Rows
            lstStore.Add(New DDl_MatStore_Data With {.Storeid = dr("Storeid"), .StoreName = dr("StoreName").ToString()})
        Next
        Return lstStore
    End Function

    ''' <summary>
    ''' Unlike the three list builders above, this one queries its procedure directly instead of
    ''' going through a DataTable method of this class.
    ''' </summary>
    Public Function GetMatCat1_List(ByVal intLibNo As Integer, ByVal guid As Integer) As List(Of DDl_MatCat_Data)
        Dim lstCategory As New List(Of DDl_MatCat_Data)
        Dim dt As DataTable = objSQLHelper.ExecuteDataTable("SP_Web_Task_GetMatCat1_List", SQLHelper.Param("@LibNo", intLibNo), SQLHelper.Param("@GUID", guid))
        For Each dr As DataRow In dt.Rows
            lstCategory.Add(New DDl_MatCat_Data With {.MCat_Id = dr("MCat_Id"), .MCat_Name = dr("MCat_Name").ToString()})
        Next
        Return lstCategory
    End Function

    ''' <summary>
    ''' The project, task number, tree id, GUID and type all go through unchanged.
    ''' </summary>
    Public Function TaskExport(ByVal ProjectId As Integer, ByVal TaskNo As Integer, ByVal TreeId As String, ByVal GUID As Integer, ByVal Type As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_Task_TaskExport", SQLHelper.Param("@ProjectId", ProjectId), SQLHelper.Param("@TaskNo", TaskNo), SQLHelper.Param("@TreeId", TreeId),
                                             SQLHelper.Param("@GUID", GUID), SQLHelper.Param("@Type", Type))
    End Function

    Public Function SP_ExportEngineeringLibrary_Reports(ByVal LibNo As Integer, ByVal TreeId As String, ByVal PageNo As Integer, ByVal SPName As String) As DataSet
        Return objSQLHelper.ExecuteDataset(SPName, SQLHelper.Param("@LibNo", LibNo), SQLHelper.Param("@TreeId", TreeId), SQLHelper.Param("@PageNo", PageNo))
    End Function

    ''' <summary>
    ''' The material and labour cost breakdowns send identical parameter lists and differ only in
    ''' the procedure. The built-up area is a Decimal, and the status list is passed as one string.
    ''' </summary>
    Public Function SP_ExpRpt_MatCostBreakup(ByVal ProjNo As Integer, ByVal TreeId As String, ByVal DateType As Integer, ByVal FromDate As Date, ByVal ToDate As Date, ByVal StatusList As String,
                                             ByVal PageNo As Integer, ByVal PageSize As Integer, ByVal BuiltUpArea As Decimal) As DataSet
        Return objSQLHelper.ExecuteDataset("SP_Web_Task_ExpRpt_MatCostBreakup", SQLHelper.Param("@ProjNo", ProjNo), SQLHelper.Param("@TreeId", TreeId), SQLHelper.Param("@DateType", DateType),
                                           SQLHelper.Param("@FromDate", FromDate), SQLHelper.Param("@ToDate", ToDate), SQLHelper.Param("@StatusList", StatusList),
                                           SQLHelper.Param("@PageNo", PageNo), SQLHelper.Param("@PageSize", PageSize), SQLHelper.Param("@BuiltUpArea", BuiltUpArea))
    End Function

    ''' <summary>
    ''' This takes the same ten arguments as SP_ExpRpt_MatCostBreakup but calls the labour
    ''' procedure.
    ''' </summary>
    Public Function SP_ExpRpt_LabCostBreakup(ByVal ProjNo As Integer, ByVal TreeId As String, ByVal DateType As Integer, ByVal FromDate As Date, ByVal ToDate As Date, ByVal StatusList As String,
                                             ByVal PageNo As Integer, ByVal PageSize As Integer, ByVal BuiltUpArea As Decimal) As DataSet
        Return objSQLHelper.ExecuteDataset("SP_Web_Task_ExpRpt_LabCostBreakup", SQLHelper.Param("@ProjNo", ProjNo), SQLHelper.Param("@TreeId", TreeId), SQLHelper.Param("@DateType", DateType),
                                           SQLHelper.Param("@FromDate", FromDate), SQLHelper.Param("@ToDate", ToDate), SQLHelper.Param("@StatusList", StatusList),
                                           SQLHelper.Param("@PageNo", PageNo), SQLHelper.Param("@PageSize", PageSize), SQLHelper.Param("@BuiltUpArea", BuiltUpArea))
    End Function

    ''' <summary>
    ''' The procedure name comes from the caller and receives the same project, tree, date-range and
    ''' status parameters, but no page size.
    ''' </summary>
    Public Function SP_ExportEngineering_Reports(ByVal ProjNo As Integer, ByVal TreeId As String, ByVal DateType As Integer, ByVal FromDate As Date, ByVal ToDate As Date, ByVal StatusList As String,
                                                 ByVal PageNo As Integer, ByVal SPName As String) As DataSet
        Return objSQLHelper.ExecuteDataset(SPName, SQLHelper.Param("@ProjNo", ProjNo), SQLHelper.Param("@TreeId", TreeId), SQLHelper.Param("@DateType", DateType),
                                           SQLHelper.Param("@FromDate", FromDate), SQLHelper.Param("@ToDate", ToDate), SQLHelper.Param("@StatusList", StatusList), SQLHelper.Param("@PageNo", PageNo))
    End Function

    ''' <summary>
    ''' The procedure name comes from the caller. It is sent caption and user text plus a GUID and
    ''' page number, rather than project or tree ids.
    ''' </summary>
    Public Function SP_ExportEngineeringVariance_Reports(ByVal ProjectName As String, ByVal TaskName As String, ByVal FilterCaption As String, ByVal ShowBasicCaption As String, ByVal UserName As String,
                                                         ByVal CompName As String, ByVal GUID As Integer, ByVal PageNo As Integer, ByVal SPName As String) As DataSet
        Return objSQLHelper.ExecuteDataset(SPName, SQLHelper.Param("@ProjectName", ProjectName), SQLHelper.Param("@TaskName", TaskName), SQLHelper.Param("@FilterCaption", FilterCaption),
                                           SQLHelper.Param("@ShowBasicCaption", ShowBasicCaption), SQLHelper.Param("@UserName", UserName), SQLHelper.Param("@CompName", CompName),
                                           SQLHelper.Param("@GUID", GUID), SQLHelper.Param("@PageNo", PageNo))
    End Function

    Public Function SP_ExportEngineeringCostBreakUp_Reports(ByVal ProjectId As Integer, ByVal TreeId As String, ByVal BuiltUpArea As Decimal, ByVal PageNo As Integer, ByVal SPName As String) As DataSet
        Return objSQLHelper.ExecuteDataset(SPName, SQLHelper.Param("@ProjectId", ProjectId), SQLHelper.Param("@TreeId", TreeId), SQLHelper.Param("@BuiltUpArea", BuiltUpArea), SQLHelper.Param("@PageNo", PageNo))
    End Function
End Class
