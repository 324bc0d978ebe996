' Business-layer front for task data: most methods pass their arguments straight to one TaskDL
' object and return its result unchanged. The Get...ForTask... methods differ: they turn the
' returned DataTable rows into typed entity lists for display in a tree. Labour, material,
' equipment and quality-check items get a tree ID of task number, a kind marker and the item's own
' number. Requisitions and work orders are listed for one material or labour of a task, and their
' tree IDs extend that parent item's ID. The only state kept is the shared data-access object.
Imports DataAccessLayer
Imports System.Data
Imports System.Data.SqlClient
Imports HighriseEntityFramework

Public Class TaskBL

    ''' <summary>
    ''' Created once with each TaskBL and reused by every method, so all calls on one TaskBL
    ''' instance go through the same TaskDL object.
    ''' </summary>
    Dim mobjTaskDL As New DataAccessLayer.TaskDL

    Public Function GetUnitIDFromTaskLibrary(ByVal intTaskNo As Integer) As Integer
        Return mobjTaskDL.GetUnitIDFromTaskLibrary(intTaskNo)
    End Function

    Public Function GetEditReasons() As DataTable
        Return mobjTaskDL.GetEditReasons
    End Function

    Public Function GetTaskIdentification(ByVal intType As Integer, ByVal GUID As Integer) As DataTable
        Return mobjTaskDL.GetTaskIdentification(intType, GUID)
    End Function

    Public Function GetUnitLibrary(ByVal intLibNo As Integer) As DataTable
        Return mobjTaskDL.GetUnitLibrary(intLibNo)
    End Function


    Public Function GetTaskDetails(ByVal intTaskNumber As Integer) As DataTable
        Return mobjTaskDL.GetTaskDetails(intTaskNumber)
    End Function

    ''' <summary>
    ''' The four trailing Id values are forwarded in the same positions that UpdateWBSTask uses for
    ''' its identification parameters, and the data layer's dictionary is returned as is.
    ''' </summary>
    Public Function CreateWBSTask(ByVal taskEntity As ProjectTask, ByVal intCopyTaskNo As Integer, ByVal intReasonId As Integer, _
                                  ByVal strUpdateRemark As String, ByVal strUserName As String, ByVal strCompName As String, _
                                  ByVal Id1 As Integer, ByVal Id2 As Integer, ByVal Id3 As Integer, ByVal Id4 As Integer) As Dictionary(Of String, Object)
        Return mobjTaskDL.CreateWBSTask(taskEntity, intCopyTaskNo, intReasonId, strUpdateRemark, strUserName, strCompName, Id1, Id2, Id3, Id4)
    End Function

    Public Function UpdateWBSTask(ByVal taskEntity As ProjectTask, ByVal intCopyTaskNo As Integer, ByVal intReasonId As Integer, _
                                  ByVal strUpdateRemark As String, ByVal strUserName As String, ByVal strCompName As String, _
                                  ByVal intIdentification1 As Integer, ByVal intIdentification2 As Integer, ByVal intIdentification3 As Integer, ByVal intIdentification4 As Integer) As Dictionary(Of String, Object)
        Return mobjTaskDL.UpdateWBSTask(taskEntity, intCopyTaskNo, intReasonId, strUpdateRemark, strUserName, strCompName, intIdentification1, intIdentification2, intIdentification3, intIdentification4)
    End Function

    Public Function UpdateWBSTaskName(ByVal taskEntity As ProjectTask, ByVal UserName As String) As Integer
        ' Only the entity's name and task number reach the data layer; every other ProjectTask
        ' field is ignored by this call.
        Return mobjTaskDL.UpdateWBSTaskName(taskEntity.tasknm, taskEntity.TaskNo, UserName)
    End Function

    Public Function DeleteWBSTask(ByVal intTaskNo As Integer, ByVal UserName As String)
        Return mobjTaskDL.DeleteWBSTask(intTaskNo, UserName)
    End Function

    ''' <summary>
    ''' Builds the child task list for one parent. The result is an empty list, not Nothing, when
    ''' the data layer returns Nothing or no rows, so callers can loop over it without a check.
    ''' </summary>
    Public Function GetTaskListFromTaskTbl(ByVal intProjectNo As Integer, ByVal intParentTaskNo As Integer) As List(Of ProjectTask)
        Dim tasks As New List(Of ProjectTask)
        Dim dt As DataTable = mobjTaskDL.GetTaskListFromTaskTbl(intProjectNo, intParentTaskNo)
        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
            For Each dr As DataRow In dt.Rows()
                Dim objTask As New ProjectTask
                objTask.TaskNo = Convert.ToInt32(dr("taskno"))
                objTask.tasknm = dr("tasknm").ToString.Trim()
                objTask.Task_Type = Convert.ToInt32(dr("Task_Type"))
                ' Task type 4 gets its volume of work and unit appended to the display name. The
                ' format keeps up to four decimals and drops trailing zeros, so name Wall, volume
                ' 12.50 and unit m3 show as Wall - 12.5 m3.
                If (objTask.Task_Type = 4) Then
                    objTask.tasknm = objTask.tasknm & " - " & String.Format("{0:0.####}", dr("TASK_VolOfWork")) & " " & dr("UnitOfWork").ToString.Trim()
                End If
                ' Parent is the number the caller asked for, while ParentId is read from the row's
                ' own Parent column, so both values are kept on each task.
                objTask.Parent = Convert.ToInt32(intParentTaskNo)
                objTask.ParentId = Convert.ToInt32(dr("Parent"))
                objTask.Status = Convert.ToInt32(dr("Status"))
                objTask.Tree_Id = dr("Tree_Id").ToString.Trim()
                tasks.Add(objTask)
            Next
        End If
        Return tasks
    End Function

    ''' <summary>
    ''' Display name folds in quantity and unit, e.g. Mason, 3 and Day give Mason   -- 3  Day.
    ''' UnitName and QuantityRequired keep the raw values for any calculation, and an empty list
    ''' comes back when there are no rows.
    ''' </summary>
    Public Function GetLabourRequirementForTaskAndLibrary(ByVal intTaskNo As Integer, ByVal intLibraryNo As Integer) As List(Of Labour)
        Dim lstLabours As New List(Of Labour)
        Dim dt As DataTable = mobjTaskDL.GetLabourRequirementForTaskAndLibrary(intTaskNo, intLibraryNo)
        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
            For Each dr As DataRow In dt.Rows()
                Dim objLabour As New Labour
                objLabour.LabourNo = Convert.ToInt32(dr("Labour_no"))
                objLabour.LabourName = dr("Labour_name").ToString.Trim() & "   -- " & dr("qty_required").ToString.Trim() & "  " & dr("unit_name").ToString.Trim()
                objLabour.UnitName = dr("unit_name").ToString.Trim()
                objLabour.QuantityRequired = Convert.ToDouble(dr("qty_Required"))
                objLabour.TaskNo = intTaskNo
                ' Node ID is task number, _L_ and labour number, e.g. task 120 and labour 7 give
                ' 120_L_7. GetWorkOrdersForTaskAndLabour builds work-order IDs under this same
                ' prefix.
                objLabour.TreeID = intTaskNo.ToString.Trim() & "_L_" & dr("Labour_no").ToString.Trim()
                lstLabours.Add(objLabour)
            Next
        End If
        Return lstLabours
    End Function

    ''' <summary>
    ''' Same row-to-entity pattern as the labour list, with the material name carrying quantity and
    ''' unit for display and the raw values kept in their own fields.
    ''' </summary>
    Public Function GetMaterialRequirementForTaskAndLibrary(ByVal intTaskNo As Integer, ByVal intLibraryNo As Integer) As List(Of MaterialLibrary)
        Dim lstMaterials As New List(Of MaterialLibrary)
        Dim dt As DataTable = mobjTaskDL.GetMaterialRequirementForTaskAndLibrary(intTaskNo, intLibraryNo)

        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
            For Each dr As DataRow In dt.Rows()
                Dim objMaterial As New MaterialLibrary
                objMaterial.MaterialNo = Convert.ToInt32(dr("material_no"))
                objMaterial.MaterialName = dr("Material_name").ToString.Trim() & "   -- " & dr("qty_required").ToString.Trim() & "  " & dr("unit_name").ToString.Trim()
                objMaterial.UnitName = dr("unit_name").ToString.Trim()
                objMaterial.QuantityRequired = Convert.ToDouble(dr("qty_Required"))
                objMaterial.TaskNo = intTaskNo
                ' Material node ID, e.g. task 120 and material 33 give 120_M_33.
                ' GetRequisitionsForTaskAndMaterial builds requisition IDs under this prefix.
                objMaterial.TreeId = intTaskNo.ToString.Trim() & "_M_" & dr("material_no").ToString.Trim()
                lstMaterials.Add(objMaterial)
            Next
        End If
        Return lstMaterials
    End Function
    ''' <summary>
    ''' Each returned ProjectTask describes the task named in the row's Dependancy column, not
    ''' intTaskNo itself. Only its number, name and an empty tree ID are filled.
    ''' </summary>
    Public Function GetDependencies(ByVal intTaskNo As Integer) As List(Of ProjectTask)
        Dim Dependencies As New List(Of ProjectTask)
        Dim dt As DataTable = mobjTaskDL.GetDependencies(intTaskNo)

        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
            For Each dr As DataRow In dt.Rows()
                Dim Dep As New ProjectTask
                Dep.TaskNo = Convert.ToInt32(dr("Dependancy"))
                Dep.tasknm = dr("tasknm").ToString.Trim()
                ' Set to an empty string rather than left unset, so dependency entries carry no
                ' tree position.
                Dep.Tree_Id = ""
                Dependencies.Add(Dep)
            Next
        End If
        Return Dependencies
    End Function

    ''' <summary>
    ''' Same pattern as labour and material, using the _E_ marker in the node ID.
    ''' </summary>
    Public Function GetEquipmentRequirementForTaskAndLibrary(ByVal intTaskNo As Integer, ByVal intLibraryNo As Integer) As List(Of EquipmentLibrary)
        Dim lstEquipments As New List(Of EquipmentLibrary)
        Dim dt As DataTable = mobjTaskDL.GetEquipmentRequirementForTaskAndLibrary(intTaskNo, intLibraryNo)

        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
            For Each dr As DataRow In dt.Rows()
                Dim objEquipment As New EquipmentLibrary
                objEquipment.EquipNo = Convert.ToInt32(dr("Equip_no"))
                objEquipment.EquipName = dr("Equip_name").ToString.Trim() & "   -- " & dr("qty_required").ToString.Trim() & "  " & dr("unit_name").ToString.Trim()
                objEquipment.UnitName = dr("unit_name").ToString.Trim()
                objEquipment.QuantityRequired = Convert.ToDouble(dr("qty_Required"))
                objEquipment.TaskNo = intTaskNo
                ' Equipment node ID, e.g. task 120 and equipment 4 give 120_E_4.
                objEquipment.TreeId = intTaskNo.ToString.Trim() & "_E_" & dr("Equip_no").ToString.Trim()
                lstEquipments.Add(objEquipment)
            Next
        End If
        Return lstEquipments
    End Function


    ''' <summary>
    ''' Quality checks carry no quantity or unit. The library id is kept as trimmed text and used
    ''' directly in the node ID.
    ''' </summary>
    Public Function GetQCRequirementForTask(ByVal intTaskNo As Integer) As List(Of QualityCheck)
        Dim lstQualityChecks As New List(Of QualityCheck)
        Dim dt As DataTable = mobjTaskDL.GetQCRequirementForTask(intTaskNo)

        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
            For Each dr As DataRow In dt.Rows()
                Dim objQualityCheck As New QualityCheck
                objQualityCheck.QCName = dr("QC_name").ToString.Trim()
                objQualityCheck.QCLibId = dr("QC_Lib_Id").ToString.Trim()
                objQualityCheck.TaskNo = intTaskNo
                ' For task 120 and QC library id 5 the node ID is 120_QC_5.
                objQualityCheck.TreeId = intTaskNo.ToString.Trim() & "_QC_" & dr("QC_Lib_Id").ToString.Trim()
                lstQualityChecks.Add(objQualityCheck)
            Next
        End If
        Return lstQualityChecks
    End Function


    ''' <summary>
    ''' Lists requisitions raised against one material of one task. The display text starts with the
    ''' requisition id. The date part is added only when Requisition_Date is not null, and the PO
    ''' part only when po_no is not null.
    ''' </summary>
    Public Function GetRequisitionsForTaskAndMaterial(ByVal intTaskNo As Integer, ByVal intMaterialNo As Integer) As List(Of Requisition)
        Dim lstRequisitions As New List(Of Requisition)
        Dim dt As DataTable = mobjTaskDL.GetRequisitionsForTaskAndMaterial(intTaskNo, intMaterialNo)

        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
            For Each dr As DataRow In dt.Rows()
                Dim objRequisition As New Requisition
                If Not IsDBNull(dr("Requisition_Date")) Then
                    ' The PO part follows the quantity, e.g. id 15, qty 20, PO 301, supplier name
                    ' X and status Open give text ending 20  -  PO NO: 301  X - Open.
                    objRequisition.RequisitionName = Convert.ToInt32(dr("Requisition_id")) & "   -- " & Format(dr("Requisition_Date"), "dd/MM/yyyy") & "  " & dr("Qty") & IIf(IsDBNull(dr("po_no")), "", "  -  PO NO: " & dr("po_no") & "  " & dr("SuppNm").ToString.Trim() & "" & " - " & dr("PO_Status").ToString.Trim() & "")
                Else
                    objRequisition.RequisitionName = Convert.ToInt32(dr("Requisition_id")) & "   -- " & dr("Qty") & IIf(IsDBNull(dr("po_no")), "", "  -  PO NO: " & dr("po_no") & "  " & dr("SuppNm").ToString.Trim() & "" & " - " & dr("PO_Status").ToString.Trim() & "")
                End If
                objRequisition.RequisitionID = Convert.ToInt32(dr("Requisition_id"))
                ' Date, PO number and PO detail id stay at their defaults when the column is null.
                ' Requisition_id and Qty are converted without a null check, so every row must
                ' carry them.
                If Not IsDBNull(dr("Requisition_Date")) Then objRequisition.RequisitionDate = dr("Requisition_Date")
                objRequisition.Quantity = Convert.ToDouble(dr("Qty"))
                If Not IsDBNull(dr("PO_No")) Then objRequisition.PONo = Convert.ToInt32(dr("PO_No"))
                objRequisition.SupplierName = dr("Suppnm").ToString.Trim()
                If Not IsDBNull(dr("Podetail_Id")) Then objRequisition.PODetailID = Convert.ToInt32(dr("Podetail_Id"))
                objRequisition.POStatus = dr("PO_Status").ToString.Trim()
                objRequisition.TaskNo = intTaskNo
                objRequisition.MaterialNo = intMaterialNo
                ' Nests under the material node, e.g. task 120, material 33 and requisition 15
                ' give 120_M_33_REQ_15.
                objRequisition.TreeID = intTaskNo.ToString.Trim() & "_M_" & intMaterialNo & "_REQ_" & dr("Requisition_id").ToString.Trim()
                lstRequisitions.Add(objRequisition)
            Next
        End If
        Return lstRequisitions
    End Function

    ''' <summary>
    ''' Lists work orders for one labour item of one task. Each display name shows the serial
    ''' number, contractor, date, quantity and status.
    ''' </summary>
    Public Function GetWorkOrdersForTaskAndLabour(ByVal intTaskNo As Integer, ByVal intLabourNo As Integer) As List(Of WorkOrder)
        Dim lstWorkOrders As New List(Of WorkOrder)
        Dim dt As DataTable = mobjTaskDL.GetWorkOrdersForTaskAndLabour(intTaskNo, intLabourNo)

        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
            For Each dr As DataRow In dt.Rows()
                Dim objWorkOrder As New WorkOrder

                ' The shown quantity is divided by the conversion factor unless the factor is 0 or
                ' 1, e.g. Qty 10 and factor 4 show 2.5, rounded to four decimals. Only the display
                ' text is converted; Quantity below keeps the raw Qty.
                If Convert.ToDouble(dr("Conversion_Factor")) <> 0 And Convert.ToDouble(dr("Conversion_Factor")) <> 1 Then
                    objWorkOrder.WorkOrderName = "WO NO : " & dr("WO_SrNo").ToString.Trim() & "   -- " & dr("ContNm").ToString.Trim() & " " & Format(dr("WODetail_Date"), "dd/MM/yyyy") & "  " & Math.Round(Val((dr("Qty")) & "") / dr("Conversion_Factor"), 4) & " " & dr("Status").ToString.Trim()
                Else
                    objWorkOrder.WorkOrderName = "WO NO : " & dr("WO_SrNo").ToString.Trim() & "   -- " & dr("ContNm").ToString.Trim() & " " & Format(dr("WODetail_Date"), "dd/MM/yyyy") & "  " & Val((dr("Qty")) & "") & " " & dr("Status").ToString.Trim()
                End If

                objWorkOrder.WONo = Convert.ToInt32(dr("WO_NO"))
                objWorkOrder.WODetailDate = dr("WODetail_Date")
                objWorkOrder.Quantity = Convert.ToDouble(dr("QTY"))
                objWorkOrder.WOSRNo = Convert.ToInt32(dr("WO_SRNo"))
                objWorkOrder.ContractorName = dr("ContNm").ToString.Trim()
                objWorkOrder.ConversionFactor = Convert.ToDouble(dr("Conversion_Factor"))
                objWorkOrder.WOStatus = dr("Status").ToString.Trim()
                objWorkOrder.TaskNo = intTaskNo
                objWorkOrder.LabourNo = intLabourNo
                ' The node ID uses WO_NO while the display text shows WO_SrNo, e.g. task 120,
                ' labour 7 and work order 88 give 120_L_7_WO_88 under the labour node 120_L_7.
                objWorkOrder.TreeID = intTaskNo.ToString.Trim() & "_L_" & intLabourNo & "_WO_" & dr("WO_NO").ToString.Trim()
                lstWorkOrders.Add(objWorkOrder)
            Next
        End If
        Return lstWorkOrders
    End Function
    ''' <summary>
    ''' Takes the first column of the first row as the library number. It returns 0 when the data
    ''' layer gives Nothing or no rows.
    ''' </summary>
    Public Function GetLibraryNoForProject(ByVal intProjectNo As Integer, ByVal intGuid As Integer) As Integer
        Dim dt As DataTable = mobjTaskDL.GetLibraryNoForProject(intProjectNo, intGuid)
        Dim intLibraryNo As Integer = 0
        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
            intLibraryNo = (dt.Rows(0)(0))
        End If
        Return intLibraryNo
    End Function

    Public Function UpdateTaskStatus(ByVal intTaskNo As Integer, ByVal intNewTaskStatus As Integer, ByVal dtDate As Date, ByVal UserName As String) As Integer
        Return mobjTaskDL.UpdateTaskStatus(intTaskNo, intNewTaskStatus, dtDate, UserName)
    End Function

    Public Function GetTaskStatus(ByVal intTaskNo As Integer) As Integer
        Return mobjTaskDL.GetTaskStatus(intTaskNo)
    End Function

    ''' <summary>
    ''' Page index and page size pass through unchanged; paging is left to the data layer.
    ''' </summary>
    Public Function GetStartDateWiseTasks(ByVal intProjectNo As Integer, ByVal intPageIndex As Integer, ByVal intPageSize As Integer) As DataSet
        Return mobjTaskDL.GetStartDateWiseTasks(intProjectNo, intPageIndex, intPageSize)
    End Function

    Public Function GetFinishDateWiseTasks(ByVal intProjectNo As Integer, ByVal intPageIndex As Integer, ByVal intPageSize As Integer) As DataSet
        Return mobjTaskDL.GetFinishDateWiseTasks(intProjectNo, intPageIndex, intPageSize)
    End Function

    ''' <summary>
    ''' The copy-with-rate flag is sent as an integer, True as 1 and False as 0. The tree ID, remark
    ''' and user name are trimmed first, and an empty string fills the data layer's last argument.
    ''' </summary>
    Public Function CopyPasteTask(ByVal intDestinationTaskNo As Integer, ByVal strSourceTaskTreeID As String, ByVal intToProjectNo As Integer, ByVal intReasonID As Integer, ByVal boolCopyWithTaskRate As Boolean, ByVal strEditRemark As String, ByVal strUserName As String)
        Return mobjTaskDL.CopyPasteTask(intDestinationTaskNo, strSourceTaskTreeID.ToString.Trim(), intToProjectNo, intReasonID, Convert.ToInt32(boolCopyWithTaskRate), strEditRemark.ToString.Trim, strUserName.ToString.Trim(), "")
    End Function

    ''' <summary>
    ''' Only the source tree ID is trimmed here; the user name goes through as given, unlike in
    ''' CopyPasteTask.
    ''' </summary>
    Public Function CutPasteTask(ByVal intDestinationTaskNo As Integer, ByVal strSourceTaskTreeID As String, ByVal intProjectNo As Integer, ByVal UserName As String)
        Return mobjTaskDL.CutPasteTask(intDestinationTaskNo, strSourceTaskTreeID.ToString.Trim(), intProjectNo, UserName)
    End Function

    ''' <summary>
    ''' The caller supplies the neighbouring task number, and the data layer's string result is
    ''' returned unchanged. MoveDownTask works the same way with the following task.
    ''' </summary>
    Public Function MoveUpTask(ByVal intTaskNo As Integer, ByVal intPreviousTaskNo As Integer) As String
        Return mobjTaskDL.MoveUpTask(intTaskNo, intPreviousTaskNo)
    End Function

    Public Function MoveDownTask(ByVal intTaskNo As Integer, ByVal intNextTaskNo As Integer) As String
        Return mobjTaskDL.MoveDownTask(intTaskNo, intNextTaskNo)
    End Function


    Public Function RebuildTaskName(ByVal intTaskNo As Integer, ByVal UserName As String) As Integer
        Return mobjTaskDL.RebuildTaskName(intTaskNo, UserName)
    End Function

    Public Function UpdateTaskDates() As Integer
        Return mobjTaskDL.UpdateTaskDates()
    End Function
    ''' <summary>
    ''' The SQL text is passed through unchanged; this layer neither builds nor inspects it.
    ''' </summary>
    Public Function TaskDetailsForExcel(ByVal sql As String) As DataTable
        Return mobjTaskDL.TaskDetailsForExcel(sql)
    End Function

    Public Function GetTaskDetailsForExcelUpdate(ByVal DocType_Id As Integer, ByVal Task_Type As Integer, ByVal Projno As Integer, ByVal Tree_Id As String) As DataTable
        Return mobjTaskDL.GetTaskDetailsForExcelUpdate(DocType_Id, Task_Type, Projno, Tree_Id)
    End Function

    ''' <summary>
    ''' TaskNo and unit_codelab are Long here, wider than the Integer task numbers used elsewhere in
    ''' this class. All values reach the data layer in the same order they arrive.
    ''' </summary>
    Public Function UpdateTaskForExcel(ByVal TaskNo As Long, ByVal VolOfWork As Double, ByVal VolOfWorkLab As Double, ByVal unit_codelab As Long, ByVal Built_Up As Double, ByVal intReasonId As Integer, _
                                  ByVal strUpdateRemark As String, ByVal strUserName As String, ByVal strCompName As String, _
                                  ByVal intIdentification1 As Integer, ByVal intIdentification2 As Integer, ByVal intIdentification3 As Integer, ByVal intIdentification4 As Integer) As Integer
        Return mobjTaskDL.UpdateTaskForExcel(TaskNo, VolOfWork, VolOfWorkLab, unit_codelab, Built_Up, intReasonId, strUpdateRemark, strUserName, strCompName, intIdentification1, intIdentification2, intIdentification3, intIdentification4)
    End Function

    Public Function GetMaterialGroup(ByVal LibNo As Integer) As DataTable
        Return mobjTaskDL.GetMaterialGroup(LibNo)
    End Function

    Public Function GetMaterialList(ByVal LibNo As Integer, ByVal materialgroupID As Integer) As DataTable
        Return mobjTaskDL.GetMaterialList(LibNo, materialgroupID)
    End Function

    Public Function GetStoreList(ByVal ProjNo As Integer, ByVal StoreName As String, ByVal guid As Integer) As DataTable
        Return mobjTaskDL.GetStoreList(ProjNo, StoreName, guid)
    End Function

    ''' <summary>
    ''' The underscore-named variants return typed lists built by the data layer, where
    ''' GetMaterialList, GetMaterialGroup, GetUnitLibrary and GetStoreList return DataTables.
    ''' </summary>
    Public Function GetMaterial_List(ByVal LibNo As Integer, ByVal materialgroupID As Integer) As List(Of Material)
        Return mobjTaskDL.GetMaterial_List(LibNo, materialgroupID)
    End Function

    Public Function GetMaterial_Group(ByVal LibNo As Integer) As List(Of DDl_MatGroup_Data)
        Return mobjTaskDL.GetMaterial_Group(LibNo)
    End Function

    Public Function GetUnit_Library(ByVal intLibNo As Integer) As List(Of DDl_MatUnit_Data)
        Return mobjTaskDL.GetUnit_Library(intLibNo)
    End Function

    Public Function GetStore_List(ByVal ProjNo As Integer, ByVal StoreName As String, ByVal guid As Integer) As List(Of DDl_MatStore_Data)
        Return mobjTaskDL.GetStore_List(ProjNo, StoreName, guid)
    End Function
    Public Function GetMatCat1_List(ByVal intLibNo As Integer, ByVal guid As Integer) As List(Of DDl_MatCat_Data)
        Return mobjTaskDL.GetMatCat1_List(intLibNo, guid)
    End Function

    ''' <summary>
    ''' Project, task, tree ID, GUID and type go straight to the data layer, and its DataTable is
    ''' returned unchanged.
    ''' </summary>
    Public Function TaskExport(ByVal ProjectId As Integer, ByVal TaskNo As Integer, ByVal TreeId As String, ByVal GUID As Integer, ByVal Type As Integer) As DataTable
        Return mobjTaskDL.TaskExport(ProjectId, TaskNo, TreeId, GUID, Type)
    End Function

End Class
