' Turns task library rows into tree-ready objects and forwards library maintenance calls to one
' shared TaskLibraryDL. Each analysis function fetches a DataTable for a task and maps every row
' into a ProjectTask, MaterialLibrary, EquipmentLibrary, QualityCheck or Labour object. For the
' requirement objects, the TreeId joins the task number, a type tag and the item number, so child
' nodes of one task stay distinct by kind. The other methods pass their arguments straight through
' for task and linkage maintenance, existence checks, tree cut and copy, and tree id regeneration.
Imports System.Data
Imports HighriseEntityFramework
Imports DataAccessLayer
Imports System.Linq
Public Class TaskLibraryBL
    ''' <summary>
    ''' Created once with the business object and reused by every method, so all calls on one
    ''' TaskLibraryBL instance share this data-access object.
    ''' </summary>
    Dim objTaskLibraryDL As New DataAccessLayer.TaskLibraryDL
#Region "---------- Analysis control functions ----------"
    '***************************************************************
    '*******  PROCEDURE FOR GETTING TASK LIST FROM TASK LIBRARY
    '***************************************************************
    Public Function GetTaskListFromTaskLibrary(intLibNo As Integer, intParentTaskNo As Integer) As List(Of ProjectTask)
        ' Starts empty so callers get an empty list, not Nothing, when the query returns no table
        ' or no rows.
        Dim lstTasks As New List(Of ProjectTask)
        Dim dt As DataTable = objTaskLibraryDL.GetTaskListFromTaskLibrary(intLibNo, intParentTaskNo)
        If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
            For Each dr As DataRow In dt.Rows
                Dim objTask As New ProjectTask
                ' Convert.ToInt32 throws on a DBNull cell, so Lib_Task_No and Task_Type must be
                ' filled in every returned row.
                objTask.TaskNo = Convert.ToInt32(dr("Lib_Task_No"))
                objTask.tasknm = dr("Task_Name").ToString().Trim()
                objTask.Task_Type = Convert.ToInt32(dr("Task_Type"))
                ' Every child gets the requested parent number rather than a value read from the
                ' row.
                objTask.Parent = Convert.ToInt32(intParentTaskNo)
                objTask.Tree_Id = dr("Tree_id").ToString().Trim()
                lstTasks.Add(objTask)
            Next
        End If
        Return lstTasks
    End Function


    '***************************************************************
    '*******  PROCEDURE FOR GETTING MATERIAL REQUIREMENT FOR A TASK FROM TASK LIBRARY
    '***************************************************************
    Public Function GetMaterialRequirementFromTaskLibrary(intTaskNo As Integer, intLibraryNo As Integer) As List(Of MaterialLibrary)
        Dim lstMaterialRequirement As New List(Of MaterialLibrary)
        ' Each row must carry qty_for_unit_Volume and unit_name, since both the display text and
        ' the separate fields read them.
        Dim dt As DataTable = objTaskLibraryDL.GetMaterialRequirementFromTaskLibrary(intTaskNo, intLibraryNo)
        If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
            For Each dr As DataRow In dt.Rows
                Dim objMaterialLibrary As New MaterialLibrary
                objMaterialLibrary.MaterialNo = Convert.ToInt32(dr("material_no"))
                ' Display text is the name, a separator, the quantity to four decimals and the
                ' unit: a row with Cement, 2.5 and bag shows as Cement   -- 2.5000  bag.
                objMaterialLibrary.MaterialName = dr("Material_name").ToString().Trim() + "   -- " + Format(dr("qty_for_unit_Volume"), "#0.0000") + "  " + dr("unit_name").ToString().Trim()
                objMaterialLibrary.UnitName = dr("unit_name").ToString().Trim()
                objMaterialLibrary.QuantityRequired = Convert.ToDouble(dr("qty_for_unit_Volume"))
                objMaterialLibrary.TaskNo = intTaskNo
                ' Key is task number, _M_ and material number, e.g. task 12 with material 5 gives
                ' 12_M_5; the tag keeps it apart from equipment, labour or QC nodes of the same
                ' task that share the number.
                objMaterialLibrary.TreeId = (intTaskNo.ToString()).ToString().Trim() + "_M_" + dr("material_no").ToString().Trim()
                lstMaterialRequirement.Add(objMaterialLibrary)
            Next
        End If
        Return lstMaterialRequirement
    End Function


    '***************************************************************
    '*******  PROCEDURE FOR GETTING EQUIPMENT REQUIREMENT FOR A TASK FROM TASK LIBRARY
    '***************************************************************
    Public Function GetEquipmentRequirementFromTaskLibrary(intTaskNo As Integer, intLibraryNo As Integer) As List(Of EquipmentLibrary)
        Dim lstEquipmentRequirement As New List(Of EquipmentLibrary)
        Dim dt As DataTable = objTaskLibraryDL.GetEquipmentRequirementFromTaskLibrary(intTaskNo, intLibraryNo)
        If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
            For Each dr As DataRow In dt.Rows
                Dim objEquipmentLibrary As New EquipmentLibrary
                objEquipmentLibrary.EquipNo = Convert.ToInt32(dr("Equip_no"))
                ' Same display format as materials: 0.25 units of an item measured in hours shows
                ' its quantity as 0.2500 followed by the unit.
                objEquipmentLibrary.EquipName = dr("Equip_name").ToString().Trim() + "   -- " + Format(dr("qty_for_unit_Volume"), "#0.0000") + "  " + dr("unit_name").ToString().Trim()
                objEquipmentLibrary.UnitName = dr("unit_name").ToString().Trim()
                objEquipmentLibrary.QuantityRequired = Convert.ToDouble(dr("qty_for_unit_Volume"))

                objEquipmentLibrary.TaskNo = intTaskNo
                ' The _E_ tag makes task 12 with equipment 5 yield 12_E_5, distinct from 12_M_5.
                objEquipmentLibrary.TreeId = (intTaskNo.ToString()).ToString().Trim() + "_E_" + dr("Equip_no").ToString().Trim()
                lstEquipmentRequirement.Add(objEquipmentLibrary)
            Next
        End If
        Return lstEquipmentRequirement
    End Function


    '***************************************************************
    '*******  PROCEDURE FOR GETTING QUALITY CHECK REQUIREMENT FOR A TASK FROM TASK LIBRARY
    '***************************************************************
    Public Function GetQCRequirementFromTaskLibrary(intTaskNo As Integer, intLibraryNo As Integer) As List(Of QualityCheck)
        Dim lstQCRequirement As New List(Of QualityCheck)
        Dim dt As DataTable = objTaskLibraryDL.GetQCRequirementFromTaskLibrary(intTaskNo, intLibraryNo)
        If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
            For Each dr As DataRow In dt.Rows
                Dim objQCLibrary As New QualityCheck
                ' QC rows carry no quantity or unit, so the name is used as read, with no quantity
                ' suffix.
                objQCLibrary.QCName = dr("QC_name").ToString().Trim()
                objQCLibrary.QCLibId = dr("QC_Lib_Id").ToString().Trim()
                objQCLibrary.TaskNo = intTaskNo
                ' Key is task number, _QC_ and the QC library id, e.g. 12_QC_3.
                objQCLibrary.TreeId = (intTaskNo.ToString()).ToString().Trim() + "_QC_" + dr("QC_Lib_Id").ToString().Trim()
                lstQCRequirement.Add(objQCLibrary)
            Next
        End If
        Return lstQCRequirement
    End Function


    '***************************************************************
    '*******  PROCEDURE FOR GETTING LABOUR REQUIREMENT FOR A TASK FROM TASK LIBRARY
    '***************************************************************
    Public Function GetLabourRequirementFromTaskLibrary(intTaskNo As Integer, intLibraryNo As Integer) As List(Of Labour)
        Dim lstLabourRequirement As New List(Of Labour)
        Dim dt As DataTable = objTaskLibraryDL.GetLabourRequirementFromTaskLibrary(intTaskNo, intLibraryNo)
        If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
            For Each dr As DataRow In dt.Rows
                Dim objLabour As New Labour
                objLabour.LabourNo = Convert.ToInt32(dr("Labour_no"))
                ' Follows the material and equipment pattern: name, quantity to four decimals,
                ' then unit.
                objLabour.LabourName = dr("Labour_name").ToString().Trim() + "   -- " + Format(dr("qty_for_unit_Volume"), "#0.0000") + "  " + dr("unit_name").ToString().Trim()
                objLabour.UnitName = dr("unit_name").ToString().Trim()
                objLabour.QuantityRequired = Convert.ToDouble(dr("qty_for_unit_Volume"))

                objLabour.TaskNo = intTaskNo
                ' The _L_ tag gives keys such as 12_L_7 for task 12 and labour 7.
                objLabour.TreeID = (intTaskNo.ToString()).ToString().Trim() + "_L_" + dr("Labour_no").ToString().Trim()
                lstLabourRequirement.Add(objLabour)
            Next
        End If

            ' An empty list is returned when nothing matched.
            Return lstLabourRequirement
    End Function
#End Region
    ''' <summary>
    ''' From here on, each method forwards to the shared data-access object and returns its result
    ''' unchanged; this layer does no validation or mapping.
    ''' </summary>
    Public Function GetTaskLibrary(intLibTaskNo As Integer) As DataTable
        Dim dt As DataTable
        dt = objTaskLibraryDL.GetTaskLibrary(intLibTaskNo)
        Return dt
    End Function
    Public Function GetLinkages(intName As Integer, intNo As Integer, intLibNo As Integer, intTaskNo As Integer) As DataTable
        Dim dt As DataTable
        dt = objTaskLibraryDL.GetLinkages(intName, intNo, intLibNo, intTaskNo)
        Return dt
    End Function
    Public Function GetUnit(intLibNo As Integer) As DataTable
        Dim dt As DataTable
        dt = objTaskLibraryDL.GetUnit(intLibNo)
        Return dt
    End Function

    Public Function GetTaskLibrarCategories(intCatId As Integer, LibNo As Integer) As DataTable
        Dim dt As DataTable
        dt = objTaskLibraryDL.GetTaskLibrarCategories(intCatId, LibNo)
        Return dt
    End Function
    ''' <summary>
    ''' All twelve arguments are forwarded positionally, so callers must supply them in exactly this
    ''' order.
    ''' </summary>
    Public Function TaskLibInsert(strTaskName As String, decTimeUnitVol As Decimal, intUnitNo As Integer, intLibParentNo As Integer, intLibChildNo As Integer, intCategoryCode As Integer, intMinQty As Integer, intLibNo As Integer, intTaskType As Integer, intLibTaskNo As Integer, UserName As String, Specificationas As String) As Integer
        Return objTaskLibraryDL.TaskLibInsert(strTaskName, decTimeUnitVol, intUnitNo, intLibParentNo, intLibChildNo, intCategoryCode, intMinQty, intLibNo, intTaskType, intLibTaskNo, UserName, Specificationas)
    End Function

    Public Function TaskLibDelete(intLibNo As Integer, intTaskNo As Integer, UserName As String) As Integer
        Return objTaskLibraryDL.TaskLibDelete(intLibNo, intTaskNo, UserName)
    End Function
    ''' <summary>
    ''' Unlike TaskLibInsert, this signature has no time-per-unit volume, child number or task type,
    ''' and it carries a second category code.
    ''' </summary>
    Public Function TaskLibUpdate(strTaskName As String, intUnitNo As Integer, intLibParentNo As Integer, intCategoryCode As Integer, intMinQty As Integer, intLibNo As Integer, intCategoryCode2 As Integer, intLibTaskNo As Integer, UserName As String) As Integer
        Return objTaskLibraryDL.TaskLibUpdate(strTaskName, intUnitNo, intLibParentNo, intCategoryCode, intMinQty, intLibNo, intCategoryCode2, intLibTaskNo, UserName)
    End Function

    ''' <summary>
    ''' LinkageInsert and LinkageUpdate take identical arguments and differ only in the data-layer
    ''' call they make.
    ''' </summary>
    Public Function LinkageInsert(intName As Integer, intLibNo As Integer, intTaskNo As Integer, intNo As Integer, decQtyUnitVol As Decimal, UserName As String, Specification As String) As Integer
        Return objTaskLibraryDL.LinkageInsert(intName, intLibNo, intTaskNo, intNo, decQtyUnitVol, UserName, Specification)
    End Function
    Public Function LinkageUpdate(intName As Integer, intLibNo As Integer, intTaskNo As Integer, intNo As Integer, decQtyUnitVol As Decimal, UserName As String, Specification As String) As Integer
        Return objTaskLibraryDL.LinkageUpdate(intName, intLibNo, intTaskNo, intNo, decQtyUnitVol, UserName, Specification)
    End Function
    Public Function LinkageDelete(intName As Integer, intLibNo As Integer, intTaskNo As Integer, intNameNo As Integer, UserName As String) As Integer
        Return objTaskLibraryDL.LinkageDelete(intName, intLibNo, intTaskNo, intNameNo, UserName)
    End Function
    ''' <summary>
    ''' QC linkages have their own insert and delete with no quantity or specification, matching QC
    ''' requirement rows, which carry neither.
    ''' </summary>
    Public Function QCLinkageInsert(intLibNo As Integer, intLibTaskNo As Integer, intQCLibId As Integer, UserName As String) As Integer
        Return objTaskLibraryDL.QCLinkageInsert(intLibNo, intLibTaskNo, intQCLibId, UserName)
    End Function
    Public Function QCLinkageDelete(intLibNo As Integer, intLibTaskNo As Integer, intQCLibId As Integer, UserName As String) As Integer
        Return objTaskLibraryDL.QCLinkageDelete(intLibNo, intLibTaskNo, intQCLibId, UserName)
    End Function
    ''' <summary>
    ''' These checks return the raw DataTable; callers judge existence from its rows.
    ''' </summary>
    Public Function CheckTaskNameAlreadyExists(strTaskName As String, LibNo As Integer) As DataTable
        Return objTaskLibraryDL.CheckTaskNameAlreadyExists(strTaskName, LibNo)
    End Function
    Public Function CheckMaterialInLibrary(taskNo As Integer, materialNo As Integer) As DataTable
        Return objTaskLibraryDL.CheckMaterialInLibrary(taskNo, materialNo)
    End Function
    Public Function CheckQualityInLibrary(taskNo As Integer, Qc_Id As Integer) As DataTable
        Return objTaskLibraryDL.CheckQualityInLibrary(taskNo, Qc_Id)
    End Function
    Public Function CheckLabourInLibrary(taskNo As Integer, labourNo As Integer) As DataTable
        Return objTaskLibraryDL.CheckLabourInLibrary(taskNo, labourNo)
    End Function
    Public Function CheckEquipmentInLibrary(taskNo As Integer, equipNo As Integer) As DataTable
        Return objTaskLibraryDL.CheckEquipmentInLibrary(taskNo, equipNo)
    End Function
    Public Function GetTaskLibListDetails(LibTaskNo As Integer) As DataTable
        Return objTaskLibraryDL.GetTaskLibListDetails(LibTaskNo)
    End Function

    ''' <summary>
    ''' The source tree id is trimmed before it reaches the data layer; a Nothing source id throws
    ''' at the ToString call.
    ''' </summary>
    Public Function CutPasteTreeNode(ByVal intDestinationTaskNo As Integer, ByVal strSourceTaskTreeID As String)
        Dim result = objTaskLibraryDL.CutPasteTreeNode(intDestinationTaskNo, strSourceTaskTreeID.ToString().Trim())
        Return result
    End Function
    ''' <summary>
    ''' Copy differs from cut only in also passing the user name through.
    ''' </summary>
    Public Function CopyPasteTreeNode(ByVal intDestinationTaskNo As Integer, ByVal strSourceTaskTreeID As String, ByVal strUser_Name As String)
        Dim result = objTaskLibraryDL.CopyPasteTreeNode(intDestinationTaskNo, strSourceTaskTreeID.ToString().Trim(), strUser_Name)
        Return result
    End Function

    ''' <summary>
    ''' Declared without a return type, so like cut and copy it hands back whatever object the data
    ''' layer returns.
    ''' </summary>
    Public Function RegenerateTaskLibTreeId(intLibNo As Integer)
        Dim result = objTaskLibraryDL.RegenerateTaskLibTreeId(intLibNo)
        Return result
    End Function
End Class
