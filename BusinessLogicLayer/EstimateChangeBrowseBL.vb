' Builds a flat DataTable report of estimate edit history for tasks, combining task, material,
' labour and equipment change records fetched through the data access layer. GetParent walks the
' task hierarchy from a starting task and adds a name row for each task whose type is 4. It then
' hands that row and the shared report table to GetEstimatebrowseDetail, which appends a heading
' row, one row per history record and summary rows of current values for the section chosen by the
' type code. All report rows share the column layout made by CreateTable, and a running name
' variable blanks repeated item names within a section. The remaining functions pass version,
' tree-id, insert, delete and paging calls straight through to the data access layer.
Imports System.Data
Imports System.Data.SqlClient
Public Class EstimateChangeBrowseBL

    ''' <summary>
    ''' Data access instance shared by every query in this class, except the per-item requirement
    ''' lookups, which create their own EditEstimateDL.
    ''' </summary>
    Dim objEstimateBrowseDL As New DataAccessLayer.EstimateChangeBrowseDL()
    ''' <summary>
    ''' Report table created once per instance when the field initializes. GetParent appends to this
    ''' same table and returns it, so rows from earlier calls on the same instance stay in it.
    ''' </summary>
    Dim dt As DataTable = CreateTable()

    ''' <summary>
    ''' Walks the task tree depth-first from intTaskNo. Each child row from GetParentTask with a
    ''' task_type of 4 produces a report section, while any other type is descended into by calling
    ''' GetParent again with that child's TaskNo. The recursive result is not assigned because every
    ''' level writes into the same field table.
    ''' </summary>
    Public Function GetParent(ByVal intTaskNo As Integer, ByVal intType As Integer, ByVal dtFromDate As Date, ByVal dtToDate As Date, ByVal intReasonId As Integer, ByVal GUID As Integer, Optional ByVal intMaterialNo As Integer = 0, Optional ByVal intLabourNo As Integer = 0, Optional ByVal intEquipmentNo As Integer = 0)
        Dim dt_parent As DataTable = objEstimateBrowseDL.GetParentTask(intTaskNo, GUID)

        If dt_parent.Rows.Count > 0 Then
            For Each dr_parent As DataRow In dt_parent.Rows
                ' The trimmed text is compared with the number 4 through late-bound conversion, so
                ' a value such as " 4 " matches, and a non-numeric task_type raises a conversion
                ' error.
                If dr_parent("task_type").ToString.Trim = 4 Then
                    Dim tasknumber As Integer = Convert.ToInt32(dr_parent("TaskNo"))

                    Dim dr As DataRow
                    ' A name-only row is added before the detail rows so each section is
                    ' introduced by its task name. It is passed on as rec so the all-items branch
                    ' can remove it again when the task has no material, labour or equipment
                    ' history.
                    dr = dt.NewRow()
                    dr("Task") = dr_parent("tasknm").ToString.Trim()
                    dt.Rows.Add(dr)
                    ' Reassigning keeps the field pointing at the returned table, which is the
                    ' instance that was passed in.
                    dt = GetEstimatebrowseDetail(tasknumber, intType, dtFromDate, dtToDate, intReasonId, dt, rec:=dr)


                Else
                    GetParent(dr_parent("TaskNo"), intType, dtFromDate, dtToDate, intReasonId, GUID)
                End If
            Next
        End If

        ' Returns the shared field table, which holds the rows from this level and from every
        ' recursive call beneath it.
        GetParent = dt


    End Function

    ''' <summary>
    ''' Defines the ten report columns. Every row added by GetEstimatebrowseDetail and GetMaterial
    ''' uses these names. Task_No, Date, Quantity and Cost are typed, so values assigned to them are
    ''' converted to Int32, DateTime or Decimal on assignment.
    ''' </summary>
    Function CreateTable() As DataTable
        Dim dtReport As DataTable
        dtReport = New DataTable

        dtReport.Columns.Add(New DataColumn("Task_No", Type.GetType("System.Int32")))
        dtReport.Columns.Add(New DataColumn("Task", Type.GetType("System.String")))
        dtReport.Columns.Add(New DataColumn("Head", Type.GetType("System.String")))
        dtReport.Columns.Add(New DataColumn("Date", Type.GetType("System.DateTime")))
        dtReport.Columns.Add(New DataColumn("Quantity", Type.GetType("System.Decimal")))
        dtReport.Columns.Add(New DataColumn("Cost", Type.GetType("System.Decimal")))
        dtReport.Columns.Add(New DataColumn("EditReason", Type.GetType("System.String")))
        dtReport.Columns.Add(New DataColumn("EditRemark", Type.GetType("System.String")))
        dtReport.Columns.Add(New DataColumn("UserName", Type.GetType("System.String")))
        dtReport.Columns.Add(New DataColumn("CompName", Type.GetType("System.String")))

        Return dtReport
    End Function

    ''' <summary>
    ''' Appends to dt the edit history of one task for the section selected by intType: 0 for task
    ''' edits, 1 for everything, 2 for material, 3 for labour and 4 for equipment. Any other value
    ''' adds nothing. The dt parameter hides the class field, so the caller decides which table
    ''' grows, and that same table is returned.
    ''' </summary>
    Public Function GetEstimatebrowseDetail(ByVal intTaskNo As Integer, ByVal intType As Integer, ByVal dtFromDate As Date, ByVal dtToDate As Date, ByVal intReasonId As Integer, ByVal dt As DataTable, Optional ByVal intMaterialNo As Integer = 0, Optional ByVal intLabourNo As Integer = 0, Optional ByVal intEquipmentNo As Integer = 0, Optional ByVal rec As DataRow = Nothing) As DataTable
        Dim dtTask As DataTable = Nothing
        ' Running name, so an item name is printed only when it changes. For names A, A, B the
        ' Head column gets "A", empty, "B". It is reset to "New" after each section so the next
        ' section's first row shows its name.
        Dim str As String = "New"
        Dim dtTaskOriginal As New DataTable
        ' Current task record, fetched for every type. Its first row supplies the present volume
        ' of work and estimated cost used in the closing summary rows and in the imported current
        ' row.
        dtTaskOriginal = objEstimateBrowseDL.GetAllTaskDetails(intTaskNo)


        Select Case intType
            Case 0
                '-------for Task
                dtTask = New DataTable
                dtTask = objEstimateBrowseDL.GetTaskDetails(intTaskNo, dtFromDate, dtToDate, intReasonId)
                ' When the task has no edit records within the date and reason filter, nothing is
                ' added, not even the heading.
                If dtTask.Rows.Count > 0 Then
                    Dim dr As DataRow
                    dr = dt.NewRow()
                    dr("Head") = "Task Edited"
                    dt.Rows.Add(dr)
                    dt.AcceptChanges()

                    If dtTaskOriginal.Rows.Count > 0 Then
                        ' The current task record is appended after the history rows so the last
                        ' row of the section shows the live values. ImportRow carries over values
                        ' only for columns whose names match.
                        dtTask.ImportRow(dtTaskOriginal.Rows(0))
                        dtTask.AcceptChanges()

                    End If
               
                    For Each dr_Task As DataRow In dtTask.Rows
                        ' Rows without an edit date get today's date before copying, so the Date
                        ' column of the report is never left empty for this section.
                        If IsDBNull(dr_Task("ER_date")) = True Then
                            dr_Task("ER_date") = Format(DateTime.Now, "dd/MM/yyyy")
                        End If
                    Next
                    For Each dr_Task As DataRow In dtTask.Rows
                        Dim dr_contr1 As DataRow
                        dr_contr1 = dt.NewRow()
                        dr_contr1("Task_No") = dr_Task("taskno")
                        ' Consecutive records with the same task name leave Head empty, grouping
                        ' them under the first one.
                        If dr_Task("tasknm").ToString.Trim() = str Then
                            dr_contr1("Head") = String.Empty

                        Else
                            str = dr_Task("tasknm").ToString.Trim()
                            dr_contr1("Head") = dr_Task("tasknm").ToString.Trim()
                        End If
                        dr_contr1("Date") = dr_Task("ER_date")
                        dr_contr1("Quantity") = dr_Task("VOLOFWORK")
                        dr_contr1("Cost") = dr_Task("estimated_cost")
                        dr_contr1("EditReason") = dr_Task("ER_Name").ToString.Trim()
                        dr_contr1("EditRemark") = dr_Task("ER_Remark").ToString.Trim()
                        dr_contr1("UserName") = dr_Task("Usr_Name").ToString.Trim()
                        dr_contr1("CompName") = dr_Task("Comp_Name").ToString.Trim()
                        dt.Rows.Add(dr_contr1)
                        dt.AcceptChanges()
                    Next
                    dt.AcceptChanges()
                    str = "New"
                End If

            Case 2
                '----------for Material
                dt = GetMaterial(dt, dtTaskOriginal, intTaskNo, dtFromDate, dtToDate, intReasonId, intMaterialNo)

            Case 3
                '-------for Labour
                Dim dtLabour As New DataTable
                dtLabour = objEstimateBrowseDL.GetLabourDetails(intTaskNo, intLabourNo, dtFromDate, dtToDate, intReasonId)
                ' As with tasks, a labour section is only written when at least one record matches
                ' the labour number, dates and reason.
                If dtLabour.Rows.Count > 0 Then
                    Dim dr As DataRow
                    dr = dt.NewRow()
                    dr("Head") = "Labour Edited"
                    dt.Rows.Add(dr)

                    For Each dr_Labour As DataRow In dtLabour.Rows
                        Dim dr_Labour1 As DataRow
                        dr_Labour1 = dt.NewRow()
                        dr_Labour1("Task_No") = dr_Labour("Task_No")

                        If dr_Labour("Labour_Name").ToString.Trim() = str Then
                            dr_Labour1("Head") = String.Empty

                        Else
                            str = dr_Labour("Labour_Name").ToString.Trim()
                            dr_Labour1("Head") = dr_Labour("Labour_Name").ToString.Trim()
                        End If
                        dr_Labour1("Date") = dr_Labour("ER_date")
                        dr_Labour1("Quantity") = dr_Labour("qty_required")
                        ' Labour cost is quantity times expected price. For example, 3 × 50 gives
                        ' 150.
                        dr_Labour1("Cost") = dr_Labour("qty_required") * dr_Labour("price_expected")
                        dr_Labour1("EditReason") = dr_Labour("ER_Name").ToString.Trim()
                        dr_Labour1("EditRemark") = dr_Labour("ER_Remark").ToString.Trim()
                        dr_Labour1("UserName") = dr_Labour("Usr_Name").ToString.Trim()
                        dr_Labour1("CompName") = dr_Labour("Comp_Name").ToString.Trim()
                        dt.Rows.Add(dr_Labour1)
                        dt.AcceptChanges()
                    Next

                    ' After the labour records, one summary row holds today's date and the task's
                    ' current volume of work and estimated cost.
                    If dtTaskOriginal.Rows.Count > 0 Then
                        Dim r3 As Data.DataRow
                        r3 = dt.NewRow()
                        r3("Date") = Format(DateTime.Now, "dd/MM/yyyy")
                        r3("Quantity") = dtTaskOriginal.Rows(0)("VOLOFWORK")
                        r3("Cost") = dtTaskOriginal.Rows(0)("estimated_cost")
                        dt.Rows.Add(r3)
                        dt.AcceptChanges()

                    End If
                    str = "New"
                End If
            Case 4
                'for Equipment
                Dim dtEquipment As New DataTable
                dtEquipment = objEstimateBrowseDL.GeEquipmentDetails(intTaskNo, intEquipmentNo, dtFromDate, dtToDate, intReasonId)

                If dtEquipment.Rows.Count > 0 Then
                    Dim dr As DataRow
                    dr = dt.NewRow()
                    dr("Head") = "Equipment Edited"
                    dt.Rows.Add(dr)

                    For Each dr_Equip As DataRow In dtEquipment.Rows
                        Dim dr_Equip1 As DataRow
                        dr_Equip1 = dt.NewRow()
                        dr_Equip1("Task_No") = dr_Equip("Task_No")
                        If dr_Equip("Equip_Name").ToString.Trim() = str Then
                            dr_Equip1("Head") = String.Empty

                        Else
                            str = dr_Equip("Equip_Name").ToString.Trim()
                            dr_Equip1("Head") = dr_Equip("Equip_Name").ToString.Trim()
                        End If
                        dr_Equip1("Date") = dr_Equip("ER_date")
                        dr_Equip1("Quantity") = dr_Equip("qty_required")
                        ' A missing expected price gives a cost of zero instead of a product with
                        ' DBNull.
                        If IsDBNull(dr_Equip("price_expected")) = False Then
                            dr_Equip1("Cost") = dr_Equip("qty_required") * dr_Equip("price_expected")

                        Else
                            dr_Equip1("Cost") = 0
                        End If
                        dr_Equip1("EditReason") = dr_Equip("ER_Name").ToString.Trim()
                        dr_Equip1("EditRemark") = dr_Equip("ER_Remark").ToString.Trim()
                        dr_Equip1("UserName") = dr_Equip("Usr_Name").ToString.Trim()
                        dr_Equip1("CompName") = dr_Equip("Comp_Name").ToString.Trim()
                        dt.Rows.Add(dr_Equip1)
                        dt.AcceptChanges()
                    Next
                    dt.AcceptChanges()
                    ' The equipment section closes with the same current-task summary row as
                    ' labour.
                    If dtTaskOriginal.Rows.Count > 0 Then
                        Dim r4 As Data.DataRow
                        r4 = dt.NewRow()
                        r4("Date") = Format(DateTime.Now, "dd/MM/yyyy")
                        r4("Quantity") = dtTaskOriginal.Rows(0)("VOLOFWORK")
                        r4("Cost") = dtTaskOriginal.Rows(0)("estimated_cost")
                        dt.Rows.Add(r4)
                        dt.AcceptChanges()
                    End If
                    str = "New"
                End If

            Case 1
                '----------for all
                Dim dtMaterial As DataTable
                Dim dtLabour As DataTable
                Dim dtEquipment As DataTable
                Dim dtAllTask As New DataTable

                ' All four histories are fetched before anything is written, so the emptiness
                ' check below can test the three item tables together.
                dtMaterial = objEstimateBrowseDL.GetMaterialDetails(intTaskNo, intMaterialNo, dtFromDate, dtToDate, intReasonId)
                dtLabour = objEstimateBrowseDL.GetLabourDetails(intTaskNo, intLabourNo, dtFromDate, dtToDate, intReasonId)
                dtEquipment = objEstimateBrowseDL.GeEquipmentDetails(intTaskNo, intEquipmentNo, dtFromDate, dtToDate, intReasonId)
                dtTask = objEstimateBrowseDL.GetTaskDetails(intTaskNo, dtFromDate, dtToDate, intReasonId)

                ' When called from GetParent, rec is the task-name row. It is dropped when
                ' material, labour and equipment all have no records, even if task edits exist,
                ' and the Task Edited block below is still appended. The And operator evaluates
                ' all three counts.
                If dtMaterial.Rows.Count = 0 And dtLabour.Rows.Count = 0 And dtEquipment.Rows.Count = 0 Then
                    dt.Rows.Remove(rec)
                    dt.AcceptChanges()
                End If

                If dtTask.Rows.Count > 0 Then
                    Dim dr As DataRow
                    dr = dt.NewRow()
                    dr("Head") = "Task Edited"
                    dt.Rows.Add(dr)

                    If dtTaskOriginal.Rows.Count > 0 Then
                        ' As in the task-only branch, the current task record follows the history
                        ' rows. Here, null edit dates are copied as they are.
                        dtTask.ImportRow(dtTaskOriginal.Rows(0))
                        dtTask.AcceptChanges()

                    End If

                    For Each dr_Task As DataRow In dtTask.Rows
                        Dim dr_contr1 As DataRow
                        dr_contr1 = dt.NewRow()
                        dr_contr1("Task_No") = dr_Task("taskno")
                        If dr_Task("tasknm").ToString.Trim() = str Then
                            dr_contr1("Head") = String.Empty

                        Else
                            str = dr_Task("tasknm").ToString.Trim()
                            dr_contr1("Head") = dr_Task("tasknm").ToString.Trim()
                        End If
                        dr_contr1("Date") = dr_Task("ER_date")
                        dr_contr1("Quantity") = dr_Task("VOLOFWORK")
                        dr_contr1("Cost") = dr_Task("estimated_cost")
                        dr_contr1("EditReason") = dr_Task("ER_Name").ToString.Trim()
                        dr_contr1("EditRemark") = dr_Task("ER_Remark").ToString.Trim()
                        dr_contr1("UserName") = dr_Task("Usr_Name").ToString.Trim()
                        dr_contr1("CompName") = dr_Task("Comp_Name").ToString.Trim()
                        dt.Rows.Add(dr_contr1)
                        dt.AcceptChanges()
                    Next
                    dt.AcceptChanges()
                    str = "New"
                End If

                ' These hold the item number of the current record, so the requirement lookup
                ' after each run uses the item just printed.
                Dim intMat As Integer = 0
                Dim intLab As Integer = 0
                Dim intEqp As Integer = 0

                If dtMaterial.Rows.Count > 0 Then

                    Dim dr As DataRow
                    dr = dt.NewRow()
                    dr("Head") = "Material Edited"
                    dt.Rows.Add(dr)
                    ' An index loop is used instead of For Each so the following row can be
                    ' inspected for the end of a run.
                    For index = 0 To dtMaterial.Rows.Count - 1

                        Dim dr_Material As DataRow = dtMaterial.Rows(index)
                        Dim dr_contr2 As DataRow = dt.NewRow()

                        intMat = dr_Material("Material_No")
                        dr_contr2("Task_No") = dr_Material("Task_No")
                        If dr_Material("Material_Name").ToString.Trim() = str Then
                            dr_contr2("Head") = String.Empty

                        Else
                            str = dr_Material("Material_Name").ToString.Trim()
                            dr_contr2("Head") = dr_Material("Material_Name").ToString.Trim()
                        End If
                        dr_contr2("Date") = dr_Material("ER_date")
                        dr_contr2("Quantity") = dr_Material("qty_required")
                        ' Material cost also scales by the conversion factor. Quantity 10, factor
                        ' 2 and price 5 give 100.
                        dr_contr2("Cost") = dr_Material("qty_required") * dr_Material("conversion_factor") * dr_Material("price_expected")
                        dr_contr2("EditReason") = dr_Material("ER_Name").ToString.Trim()
                        dr_contr2("EditRemark") = dr_Material("ER_Remark").ToString.Trim()
                        dr_contr2("UserName") = dr_Material("Usr_Name").ToString.Trim()
                        dr_contr2("CompName") = dr_Material("Comp_Name").ToString.Trim()
                        dt.Rows.Add(dr_contr2)
                        dt.AcceptChanges()

                        Dim flg As Boolean = False
                        ' Look-ahead row: the next record, or the current one again at the last
                        ' index, which keeps the index in range. flg marks the last row.
                        Dim dr_Mat As DataRow = dtMaterial.Rows(IIf(index + 1 = dtMaterial.Rows.Count, index, index + 1))
                        If index + 1 = dtMaterial.Rows.Count Then
                            flg = True
                        End If

                        ' A summary row is emitted at the end of each run of equal Material_No
                        ' values. Numbers 7, 7, 9 give summaries after the second row, because the
                        ' next is 9, and after the third, because it is last. Runs are only
                        ' detected when records for the same material are adjacent.
                        If dr_Material("Material_No").Equals(dr_Mat("Material_No")) = False Or flg = True Then
                            Dim dl As New DataAccessLayer.EditEstimateDL()
                            Dim dt1 As New DataTable
                            ' Current requirement of this material on the task. The summary row
                            ' shows its quantity and quantity times price dated today, so 4 × 25
                            ' gives 100. No row is added when no requirement is found.
                            dt1 = dl.GetMaterialRequirement(intMat, intTaskNo)
                            If dt1.Rows.Count > 0 Then
                                Dim dr_TaskUpdate As DataRow
                                dr_TaskUpdate = dt.NewRow()
                                dr_TaskUpdate("Date") = Format(DateTime.Now, "dd/MM/yyyy")
                                dr_TaskUpdate("Quantity") = dt1.Rows(0)("Qty_Required")
                                dr_TaskUpdate("Cost") = dt1.Rows(0)("Qty_Required") * dt1.Rows(0)("Price_expected")
                                dt.Rows.Add(dr_TaskUpdate)
                                dt.AcceptChanges()
                            End If
                        End If
                    Next
                    str = "New"
                End If

                If dtLabour.Rows.Count > 0 Then

                    Dim dr2 As DataRow
                    dr2 = dt.NewRow()
                    dr2("Head") = "Labour Edited"
                    dt.Rows.Add(dr2)
                    For index = 0 To dtLabour.Rows.Count - 1
                        Dim dr_Labour As DataRow = dtLabour.Rows(index)
                        ' The labour number is captured before the row is copied so the
                        ' requirement lookup at the end of the run refers to this labour item.
                        intLab = dr_Labour("Labour_No")
                        Dim dr_contr3 As DataRow = dt.NewRow()

                        dr_contr3("Task_No") = dr_Labour("Task_No")

                        If dr_Labour("Labour_Name").ToString.Trim() = str Then
                            dr_contr3("Head") = String.Empty

                        Else
                            str = dr_Labour("Labour_Name").ToString.Trim()
                            dr_contr3("Head") = dr_Labour("Labour_Name").ToString.Trim()
                        End If
                        dr_contr3("Date") = dr_Labour("ER_date")
                        dr_contr3("Quantity") = dr_Labour("qty_required")
                        dr_contr3("Cost") = dr_Labour("qty_required") * dr_Labour("price_expected")
                        dr_contr3("EditReason") = dr_Labour("ER_Name").ToString.Trim()
                        dr_contr3("EditRemark") = dr_Labour("ER_Remark").ToString.Trim()
                        dr_contr3("UserName") = dr_Labour("Usr_Name").ToString.Trim()
                        dr_contr3("CompName") = dr_Labour("Comp_Name").ToString.Trim()
                        dt.Rows.Add(dr_contr3)
                        dt.AcceptChanges()

                        Dim flg As Boolean = False
                        ' Same look-ahead as for materials, keyed on Labour_No. At the last index
                        ' the current row is reused and flg forces the summary.
                        Dim dr_Labour1 As DataRow = dtLabour.Rows(IIf(index + 1 = dtLabour.Rows.Count, index, index + 1))
                        If index + 1 = dtLabour.Rows.Count Then
                            flg = True
                        End If

                        If dr_Labour("Labour_No").Equals(dr_Labour1("Labour_No")) = False Or flg = True Then
                            Dim dl As New DataAccessLayer.EditEstimateDL()
                            Dim dt1 As New DataTable
                            ' The current labour requirement supplies the closing quantity and
                            ' quantity-times-price cost for this labour item.
                            dt1 = dl.GetLabourRequirement(intLab, intTaskNo)
                            If dt1.Rows.Count > 0 Then
                                Dim dr_TaskUpdate As DataRow
                                dr_TaskUpdate = dt.NewRow()
                                dr_TaskUpdate("Date") = Format(DateTime.Now, "dd/MM/yyyy")
                                dr_TaskUpdate("Quantity") = dt1.Rows(0)("Qty_Required")
                                dr_TaskUpdate("Cost") = dt1.Rows(0)("Qty_Required") * dt1.Rows(0)("Price_expected")
                                dt.Rows.Add(dr_TaskUpdate)
                                dt.AcceptChanges()
                            End If
                        End If
                    Next
                    dt.AcceptChanges()

                    str = "New"
                End If


                If dtEquipment.Rows.Count > 0 Then
                    Dim dr4 As DataRow
                    dr4 = dt.NewRow()
                    dr4("Head") = "Equipment Edited"
                    dt.Rows.Add(dr4)

                    For index = 0 To dtEquipment.Rows.Count - 1
                        Dim dr_Equip As DataRow = dtEquipment.Rows(index)
                        ' The equipment number is captured for the requirement lookup once the run
                        ' of equal Equip_No values ends.
                        intEqp = dr_Equip("Equip_No")
                        Dim dr_contr4 As DataRow = dt.NewRow()
                        dr_contr4("Task_No") = dr_Equip("Task_No")

                        If dr_Equip("Equip_Name").ToString.Trim() = str Then
                            dr_contr4("Head") = String.Empty

                        Else
                            str = dr_Equip("Equip_Name").ToString.Trim()
                            dr_contr4("Head") = dr_Equip("Equip_Name").ToString.Trim()
                        End If
                        dr_contr4("Date") = dr_Equip("ER_date")
                        dr_contr4("Quantity") = dr_Equip("qty_required")
                        ' As in the equipment-only branch, a missing price yields zero cost rather
                        ' than a DBNull product.
                        If IsDBNull(dr_Equip("price_expected")) = False Then
                            dr_contr4("Cost") = dr_Equip("qty_required") * dr_Equip("price_expected")

                        Else
                            dr_contr4("Cost") = 0
                        End If
                        dr_contr4("EditReason") = dr_Equip("ER_Name").ToString.Trim()
                        dr_contr4("EditRemark") = dr_Equip("ER_Remark").ToString.Trim()
                        dr_contr4("UserName") = dr_Equip("Usr_Name").ToString.Trim()
                        dr_contr4("CompName") = dr_Equip("Comp_Name").ToString.Trim()
                        dt.Rows.Add(dr_contr4)
                        dt.AcceptChanges()

                        Dim flg As Boolean = False
                        Dim dr_equp1 As DataRow = dtEquipment.Rows(IIf(index + 1 = dtEquipment.Rows.Count, index, index + 1))
                        If index + 1 = dtEquipment.Rows.Count Then
                            flg = True
                        End If

                        ' Summary after each run of equal Equip_No values, or after the final
                        ' record, using the current equipment requirement.
                        If dr_Equip("Equip_No").Equals(dr_equp1("Equip_No")) = False Or flg = True Then
                            Dim dl As New DataAccessLayer.EditEstimateDL()
                            Dim dt1 As New DataTable
                            dt1 = dl.GetEquipmentRequirement(intEqp, intTaskNo)
                            If dt1.Rows.Count > 0 Then

                                Dim dr_TaskUpdate As DataRow
                                dr_TaskUpdate = dt.NewRow()
                                dr_TaskUpdate("Date") = Format(DateTime.Now, "dd/MM/yyyy")
                                dr_TaskUpdate("Quantity") = dt1.Rows(0)("Qty_Required")
                                dr_TaskUpdate("Cost") = dt1.Rows(0)("Qty_Required") * dt1.Rows(0)("Price_expected")
                                dt.Rows.Add(dr_TaskUpdate)
                                dt.AcceptChanges()

                            End If
                        End If
                    Next
                    dt.AcceptChanges()
                    str = "New"
                End If

        End Select

        Return dt
    End Function
    ''' <summary>
    ''' Writes the material-only section used for type 2. Unlike the all-items path, it adds a
    ''' single summary row after all records, taken from the current task record rather than from
    ''' per-material requirements. intLabourNo and intEquipmentNo are accepted but not read.
    ''' </summary>
    Private Function GetMaterial(ByVal dt As DataTable, ByVal dtTask As DataTable, ByVal intTaskNo As Integer, ByVal dtFromDate As Date, ByVal dtToDate As Date, ByVal intReasonId As Integer, Optional ByVal intMaterialNo As Integer = 0, Optional ByVal intLabourNo As Integer = 0, Optional ByVal intEquipmentNo As Integer = 0) As DataTable
        Dim dtMaterial As New DataTable
        ' Running name for blanking repeated material names. It starts as "New" so the first
        ' record always gets a non-"New" comparison.
        Dim str As String = "New"

        dtMaterial = objEstimateBrowseDL.GetMaterialDetails(intTaskNo, intMaterialNo, dtFromDate, dtToDate, intReasonId)
        If dtMaterial.Rows.Count > 0 Then
            Dim dr As DataRow
            dr = dt.NewRow()
            dr("Head") = "Material Edited"
            dt.Rows.Add(dr)
            For Each dr_Material As DataRow In dtMaterial.Rows
                Dim dr_contr2 As DataRow
                dr_contr2 = dt.NewRow()

                dr_contr2("Task_No") = dr_Material("Task_No")
                If dr_Material("Material_Name").ToString.Trim() = str Then
                    dr_contr2("Head") = String.Empty

                Else
                    str = dr_Material("Material_Name").ToString.Trim()
                    dr_contr2("Head") = dr_Material("Material_Name").ToString.Trim()
                End If
                dr_contr2("Date") = dr_Material("ER_date")
                dr_contr2("Quantity") = dr_Material("qty_required")
                ' Cost is quantity × conversion factor × expected price. For example, 10 × 2 × 5
                ' gives 100.
                dr_contr2("Cost") = dr_Material("qty_required") * dr_Material("conversion_factor") * dr_Material("price_expected")
                dr_contr2("EditReason") = dr_Material("ER_Name").ToString.Trim()
                dr_contr2("EditRemark") = dr_Material("ER_Remark").ToString.Trim()
                dr_contr2("UserName") = dr_Material("Usr_Name").ToString.Trim()
                dr_contr2("CompName") = dr_Material("Comp_Name").ToString.Trim()
                dt.Rows.Add(dr_contr2)
                dt.AcceptChanges()
            Next
            dt.AcceptChanges()
            ' Here dtTask is the current task record from GetAllTaskDetails, not task edit
            ' history. Its first row gives the closing volume and cost.
            If dtTask.Rows.Count > 0 Then
                Dim r2 As Data.DataRow
                r2 = dt.NewRow()
                r2("Date") = Format(DateTime.Now, "dd/MM/yyyy")
                r2("Quantity") = dtTask.Rows(0)("VOLOFWORK")
                r2("Cost") = dtTask.Rows(0)("estimated_cost")
                dt.Rows.Add(r2)
                dt.AcceptChanges()

            End If
        End If

        Return dt
    End Function


    Function GetEstimateVersionBrowseDetails(ByVal projNo As Integer, ByVal treeID As String, ByVal parentId As Integer) As DataTable
        ' Passes the project, tree id and parent id straight to the data layer and returns its
        ' table.
        Return objEstimateBrowseDL.GetEstimateVersionBrowseDetails(projNo, treeID, parentId)
    End Function

    Function GetVersionCountProjectwise(ByVal projNo As Integer) As Integer
        Dim dt As DataTable = objEstimateBrowseDL.GetVersionCountProjectwise(projNo)
        ' Reads the first cell of the first row as the count. The query must return at least one
        ' row with a numeric value, otherwise Rows(0) or CInt throws.
        Return CInt(dt.Rows(0)(0).ToString())
    End Function

    Function GetProjectVersionList(ByVal projNo As Integer) As DataTable
        ' Returns the data layer's version list for the project unchanged.
        Return objEstimateBrowseDL.GetProjectVersionList(projNo)
    End Function

    Function GetMatLabEqp_EstimateVersionBrowseDetails(ByVal projNo As Integer, ByVal treeId As String, ByVal categoryId As Integer, ByVal vertreeid As String) As DataTable
        ' Passes the project, tree id, category and version tree id straight through.
        Return objEstimateBrowseDL.GetMatLabEqp_EstimateVersionBrowseDetails(projNo, treeId, categoryId, vertreeid)
    End Function

    Function GetMatLabEqpTreeId(ByVal No As Integer, ByVal categoryId As Integer) As String
        Dim TreeId As String = ""
        Dim dt As DataTable = New DataTable
        dt = objEstimateBrowseDL.GetMatLabEqpTreeId(No, categoryId)
        If dt.Rows.Count > 0 Then
            ' The trimmed first cell of the first row is the tree id. An empty string is returned
            ' when no row is found.
            TreeId = dt.Rows(0)(0).ToString().Trim()
        End If
        Return TreeId
    End Function

    Function RptEstimateversion_Insert(ByVal arrList As ArrayList) As Integer
        ' Hands the whole list to the data layer and returns its integer result unchanged.
        Return objEstimateBrowseDL.RptEstimateversion_Insert(arrList)
    End Function

    Function RptEstimateversion_Delete(ByVal username As String, ByVal GUID As Integer) As Integer
        ' Deletes by user name and GUID in the data layer and returns its integer result.
        Return objEstimateBrowseDL.RptEstimateversion_Delete(username, GUID)
    End Function

    Function estimatechangedata(ByVal projNo As Integer, ByVal taskno As Integer, ByVal fromdate As String, ByVal todate As String, ByVal reasonid As Integer, itemtype As Integer, ByVal ItemNo As Integer, ByVal intCurrentPageIndex As Integer, ByVal intPageSize As Integer) As DataTable
        ' Dates are passed as strings, and paging as a page index and size. All filtering and
        ' paging happen in the data layer.
        Return objEstimateBrowseDL.estimatechangedata(projNo, taskno, fromdate, todate, reasonid, itemtype, ItemNo, intCurrentPageIndex, intPageSize)
    End Function
End Class
