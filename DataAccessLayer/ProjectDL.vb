Imports System.Data
Imports HighriseEntityFramework

Public Class ProjectDL
    ''' <summary>
    ''' Each instance owns its SQLHelper. All methods below are single stored-procedure calls except
    ''' the two grid mappers, which convert rows to typed lists.
    ''' </summary>
    Private objSQLHelper As New SQLHelper

    Public Function InsertUpdateProject(ByVal objProject As Project, ByVal UserName As String, ByVal GUID As Integer, ByVal IsCopyPrj As Integer, ByVal CopyFromPrj As Integer, ByVal CompNm As String) As Integer
        ' Sends 36 properties of the Project object plus the user name, GUID, the copy flag with
        ' its source project, and the computer name, 41 parameters in all. Any new Project field
        ' must be added here by hand.
        Return objSQLHelper.ExecuteInteger("SP_Web_Project_InsertUpdateProject", SQLHelper.Param("@ProjectNo", objProject.ProjectNo), SQLHelper.Param("@ProjectName", objProject.ProjectName),
                                           SQLHelper.Param("@ProjectShortName", objProject.ProjectShortName), SQLHelper.Param("@IsBudgetLock", objProject.IsBudgetLock), SQLHelper.Param("@LibraryNo", objProject.LibraryNo),
                                           SQLHelper.Param("@CompanyNo", objProject.CompanyNo), SQLHelper.Param("@Address", objProject.Address), SQLHelper.Param("@EngineerInCharge", objProject.EngineerInCharge),
                                           SQLHelper.Param("@Startdt", objProject.Startdt), SQLHelper.Param("@LevelCount", objProject.LevelCount), SQLHelper.Param("@Architect1", objProject.Architect1),
                                           SQLHelper.Param("@Structural1", objProject.Structural1), SQLHelper.Param("@LegalAdv", objProject.LegalAdv), SQLHelper.Param("@ProjStatus", objProject.ProjStatus),
                                           SQLHelper.Param("@LegalAddress", objProject.LegalAddress), SQLHelper.Param("@SiteContactNo", objProject.SiteContactNo), SQLHelper.Param("@PlotSpecification", objProject.PlotSpecification),
                                           SQLHelper.Param("@JobNo", objProject.JobNo), SQLHelper.Param("@CSTNo", objProject.CSTNo), SQLHelper.Param("@VATNo", objProject.VATNo), SQLHelper.Param("@ECCNo", objProject.ECCNo),
                                           SQLHelper.Param("@BuiltupArea", objProject.BuiltupArea), SQLHelper.Param("@SaleableArea", objProject.SaleableArea), SQLHelper.Param("@CarpetArea", objProject.CarpetArea),
                                           SQLHelper.Param("@TDRArea", objProject.TDRArea), SQLHelper.Param("@ProjCatId1", objProject.ProjCatId1), SQLHelper.Param("@ProjCatId2", objProject.ProjCatId2),
                                           SQLHelper.Param("@LocationId", objProject.LocationId), SQLHelper.Param("@PlotArea", objProject.PlotArea), SQLHelper.Param("@FSI", objProject.FSI),
                                           SQLHelper.Param("@ProjSanctionDate", objProject.ProjSanctionDate), SQLHelper.Param("@ProjSanctionNo", objProject.ProjSanctionNo), SQLHelper.Param("@FinishDate", objProject.FinishDate),
                                           SQLHelper.Param("@StateId", objProject.StateId), SQLHelper.Param("@RERARegNo", objProject.RERARegNo), SQLHelper.Param("@RERARegDate", objProject.RERARegDate),
                                           SQLHelper.Param("@UserName", UserName), SQLHelper.Param("@GUID", GUID), SQLHelper.Param("@IsCopyPrj", IsCopyPrj), SQLHelper.Param("@CopyFromPrj", CopyFromPrj), SQLHelper.Param("@CompNm", CompNm))
    End Function

    Public Function UserRightsInsertUpdate_ByRoleID(ByVal UserRight_Id As Integer, ByVal RoleId As String, ByVal RightType As Integer, ByVal RefId As Integer, ByVal RightId As Integer, ByVal Right As Integer, ByVal Remark As String) As Integer
        ' RoleId is a String, while the right type, reference, right id and right value are
        ' Integers.
        Return objSQLHelper.ExecuteInteger("SP_Web_Project_UserRightsInsertUpdate_ByRoleID", SQLHelper.Param("@UserRightId", UserRight_Id), SQLHelper.Param("@RoleId", RoleId), SQLHelper.Param("@RightType", RightType),
                                           SQLHelper.Param("@RefId", RefId), SQLHelper.Param("@RightId", RightId), SQLHelper.Param("@Right", Right), SQLHelper.Param("@Remark", Remark))
    End Function

    Public Function CheckProjectIsUsed(ByVal intProjectNo As Integer) As DataTable
        ' A separate check from DeleteProject, which does not call it.
        Return objSQLHelper.ExecuteDataTable("SP_Web_Project_CheckProjectIsUsed", SQLHelper.Param("@ProjectNo", intProjectNo))
    End Function

    Public Function DeleteProject(ByVal intProjectNo As Integer, ByVal RoleId As String, ByVal UserId As String) As Integer
        ' Delete carries the role and user ids with the project number.
        Return objSQLHelper.ExecuteInteger("SP_Web_Project_DeleteProject", SQLHelper.Param("@ProjectNo", intProjectNo), SQLHelper.Param("@RoleId", RoleId), SQLHelper.Param("@UserId", UserId))
    End Function

    Public Function GetProjectDetails(ByVal intProjectNo As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_Project_GetProjectDetails", SQLHelper.Param("@ProjectNo", intProjectNo))
    End Function

    Public Function GetProjectMasterData(ByVal GUID As Integer) As DataSet
        Return objSQLHelper.ExecuteDataset("SP_Web_Project_GetProjectMasterData", SQLHelper.Param("@GUID", GUID))
    End Function

    Public Function GetProjectAsPerLibrary(ByVal LibNo As Integer, ByVal RoleId As String, ByVal UserId As String, ByVal GUID As Integer) As DataTable
        ' Filters projects by library and also sends role, user and GUID.
        Return objSQLHelper.ExecuteDataTable("SP_Web_Project_GetProjectAsPerLibrary", SQLHelper.Param("@LibNo", LibNo), SQLHelper.Param("@RoleId", RoleId), SQLHelper.Param("@UserId", UserId), SQLHelper.Param("@GUID", GUID))
    End Function

    Public Function GetAllProjects(ByVal RoleId As String, ByVal intCurrentPageIndex As Integer, ByVal intPageSize As Integer, ByVal ProjNM As String, ByVal GUID As Integer, ByVal UserId As String) As DataSet
        ' Same parameter list as GetAllProjectsWithPaging but a different procedure. Page index
        ' and size pass through unchanged.
        Return objSQLHelper.ExecuteDataset("SP_Web_Project_GetAllProjects", SQLHelper.Param("@RoleId", RoleId), SQLHelper.Param("@PageIndex", intCurrentPageIndex), SQLHelper.Param("@PageSize", intPageSize),
                                           SQLHelper.Param("@ProjNM", ProjNM), SQLHelper.Param("@GUID", GUID), SQLHelper.Param("@UserId", UserId))
    End Function

    Public Function GetProjectList(ByVal RoleId As String, ByVal GUID As Integer, ByVal UserId As String) As DataTable
        ' Unpaged list for the same role, GUID and user filters.
        Return objSQLHelper.ExecuteDataTable("SP_Web_Project_GetProjectList", SQLHelper.Param("@RoleId", RoleId), SQLHelper.Param("@GUID", GUID), SQLHelper.Param("@UserId", UserId))
    End Function

    Public Function GetBaseLineVersionList(ByVal Projectid As String) As DataTable
        ' Project id travels as a String here and in GetProjectLineVersionList.
        Return objSQLHelper.ExecuteDataTable("SP_Web_Project_GetBaseLineVersionList", SQLHelper.Param("@ProjectId", Projectid))
    End Function

    Public Function GetProjectLineVersionList(ByVal Projectid As String) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_Project_GetProjectLineVersionList", SQLHelper.Param("@ProjectId", Projectid))
    End Function

    Public Function GetReportList(ByVal Type As Integer, ByVal GUID As Integer) As DataTable
        ' Filters reports by type and GUID.
        Return objSQLHelper.ExecuteDataTable("SP_Web_Project_GetReportList", SQLHelper.Param("@Type", Type), SQLHelper.Param("@GUID", GUID))
    End Function

    Public Function GetLibraryCurrent(ByVal strUserName As String, ByVal ProjNo As Integer, ByVal GUID As Integer) As DataTable
        ' Sends the user name, project number and GUID.
        Return objSQLHelper.ExecuteDataTable("SP_Web_Project_GetLibraryCurrent", SQLHelper.Param("@UserName", strUserName), SQLHelper.Param("@ProjNo", ProjNo), SQLHelper.Param("@GUID", GUID))
    End Function

    Public Function CheckProjectNameAvailable(ByVal projName As String, ByVal GUID As Integer) As DataTable
        ' Checks a project name within a GUID.
        Return objSQLHelper.ExecuteDataTable("SP_Web_Project_CheckProjectNameAvailable", SQLHelper.Param("@ProjName", projName), SQLHelper.Param("@GUID", GUID))
    End Function

    Public Function LastProjectSaved(ByVal Projnm As String, ByVal GUID As Integer) As DataTable
        ' Looks up by project name within a GUID and returns the procedure's rows.
        Return objSQLHelper.ExecuteDataTable("SP_Web_Project_LastProjectSaved", SQLHelper.Param("@ProjNM", Projnm), SQLHelper.Param("@GUID", GUID))
    End Function

    Public Function ProjectWBSCopyPaste(ByVal OldTree_Id As String, ByVal NewParent As Integer, ByVal ToProjectNo As Integer, ByVal Reason_id As Integer, ByVal Edit_Remark As String, ByVal UserNm As String, ByVal CompNm As String, ByVal Copy_With_Rate As Integer) As Integer
        ' The source subtree is named by its tree id string. The destination is a parent number in
        ' a target project. Reason, remark, user and computer names, and the Copy_With_Rate
        ' integer travel with it.
        Return objSQLHelper.ExecuteInteger("SP_Web_Project_ProjectWBSCopyPaste", SQLHelper.Param("@OldTreeId", OldTree_Id), SQLHelper.Param("@NewParent", NewParent), SQLHelper.Param("@ToProjectNo", ToProjectNo),
                                           SQLHelper.Param("@ReasonId", Reason_id), SQLHelper.Param("@EditRemark", Edit_Remark), SQLHelper.Param("@UserName", UserNm), SQLHelper.Param("@CompName", CompNm),
                                           SQLHelper.Param("@CopyWithRate", Copy_With_Rate))
    End Function

    Public Function GetEstimateVersionDetails(ByVal ProjNo As Integer, ByVal TaskNo As Integer, ByVal SelectType As Integer, ByVal LibItemNo As Integer) As DataTable
        ' Sends project, task, selection type and library item number.
        Return objSQLHelper.ExecuteDataTable("SP_Web_Project_GetEstimateVersionDetails", SQLHelper.Param("@ProjNo", ProjNo), SQLHelper.Param("@TaskNo", TaskNo), SQLHelper.Param("@SelectType", SelectType),
                                             SQLHelper.Param("@LibItemNo", LibItemNo))
    End Function

    Public Function GetBudgetProcessDetails(ByVal ProjNo As Integer, ByVal Parent As Integer, ByVal Type As Integer, ByVal Level As Integer, ByVal FromDate As Date, ByVal ToDate As Date, ByVal UserNm As String, ByVal HostNm As String, ByVal SelectType As Integer, ByVal Report_id As Integer) As DataTable
        ' FromDate and ToDate are Date values here, while GetDrillDownData takes them as Strings.
        Return objSQLHelper.ExecuteDataTable("SP_Web_Project_GetBudgetProcessDetails", SQLHelper.Param("@ProjNo", ProjNo), SQLHelper.Param("@Parent", Parent), SQLHelper.Param("@Type", Type),
                                             SQLHelper.Param("@Level", Level), SQLHelper.Param("@FromDate", FromDate), SQLHelper.Param("@ToDate", ToDate), SQLHelper.Param("@UserName", UserNm),
                                             SQLHelper.Param("@HostName", HostNm), SQLHelper.Param("@SelectType", SelectType), SQLHelper.Param("@ReportId", Report_id))
    End Function

    Public Function GetBudgetProcessDetails_Test(ByVal ProjNo As Integer, ByVal Parent As Integer) As DataTable
        ' Takes only project and parent, compared with the ten parameters of
        ' GetBudgetProcessDetails.
        Return objSQLHelper.ExecuteDataTable("SP_Web_Project_GetBudgetProcessDetails_Test", SQLHelper.Param("@ProjNo", ProjNo), SQLHelper.Param("@Parent", Parent))
    End Function

    Public Function LoadAllocateHistory(ByVal taskno As Integer, ByVal transtype As Integer) As DataTable
        ' Keyed by task and transaction type.
        Return objSQLHelper.ExecuteDataTable("SP_Web_Project_LoadAllocateHistory", SQLHelper.Param("@TaskNo", taskno), SQLHelper.Param("@TransType", transtype))
    End Function

    Public Function LoadTemplates(ByVal GUID As Integer) As DataTable
        ' Template list for one GUID.
        Return objSQLHelper.ExecuteDataTable("SP_Web_Project_LoadTemplates", SQLHelper.Param("@GUID", GUID))
    End Function

    Public Function LoadPopUpTemplateData(ByVal ReportID As Integer) As DataTable
        ' Template data for one report id.
        Return objSQLHelper.ExecuteDataTable("SP_Web_Project_LoadPopUpTemplateData", SQLHelper.Param("@ReportId", ReportID))
    End Function

    Public Function GetTaskBudgetDetails(ByVal ProjNo As Integer, ByVal TaskNo As Integer) As DataTable
        ' Budget rows for one task within a project.
        Return objSQLHelper.ExecuteDataTable("SP_Web_Project_GetTaskBudgetDetails", SQLHelper.Param("@ProjNo", ProjNo), SQLHelper.Param("@TaskNo", TaskNo))
    End Function

    Public Function GetTaskBudgetDetailsTree(ByVal ProjNo As Integer, ByVal TaskNo As Integer, ByVal mode As Integer, ByVal VersionNos As String) As DataTable
        ' VersionNos is a single String, so whatever version list the caller builds reaches the
        ' procedure as one value.
        Return objSQLHelper.ExecuteDataTable("SP_Web_Project_GetTaskBudgetDetailsTree", SQLHelper.Param("@ProjNo", ProjNo), SQLHelper.Param("@TaskNo", TaskNo), SQLHelper.Param("@Mode", mode),
                                             SQLHelper.Param("@VersionNos", VersionNos))
    End Function

    Public Function SP_Web_GetTaskBudgetDetails_identification(ByVal ProjNo As Integer, ByVal TaskNo As Integer) As DataTable
        ' Sends the same project and task pair as GetTaskBudgetDetails, to a different procedure.
        Return objSQLHelper.ExecuteDataTable("SP_Web_Project_GetTaskBudgetDetails_identification", SQLHelper.Param("@ProjNo", ProjNo), SQLHelper.Param("@TaskNo", TaskNo))
    End Function

    Public Function WBSBudgetTrans_InsertUpdate(ByVal objProject As WBSBudget) As String
        ' Sends 11 WBSBudget properties and returns the scalar as text, with String.Empty for
        ' Nothing or DBNull.
        Return Convert.ToString(objSQLHelper.ExecuteScalar("SP_Web_Project_WBSBudgetTrans_InsertUpdate", SQLHelper.Param("@WBTranId", objProject.WBTran_Id), SQLHelper.Param("@TaskNo", objProject.TaskNo),
                                                           SQLHelper.Param("@BudgetType", objProject.Budget_Type), SQLHelper.Param("@BudgAmount", objProject.BudgAmount), SQLHelper.Param("@Remark", objProject.Remark),
                                                           SQLHelper.Param("@UserName", objProject.UserName), SQLHelper.Param("@CompName", objProject.CompName), SQLHelper.Param("@RefType", objProject.Ref_Type),
                                                           SQLHelper.Param("@RefId", objProject.Ref_Id), SQLHelper.Param("@TransType", objProject.Trans_Type), SQLHelper.Param("@ValidTillDate", objProject.ValidTill_Date)))
    End Function

    Public Function GetWBSTransaction(ByVal TaskNo As Integer, ByVal Trans_Type As Integer) As DataTable
        ' Transactions for one task, filtered by transaction type.
        Return objSQLHelper.ExecuteDataTable("SP_Web_Project_GetWBSTransaction", SQLHelper.Param("@TaskNo", TaskNo), SQLHelper.Param("@TransType", Trans_Type))
    End Function

    Public Function ApproveWbsTransaction(ByVal WBTrans_id As Integer, ByVal User_Name As String, ByVal Comp_Name As String) As String
        ' Approval records the user and computer names and returns the procedure's scalar as text.
        Return Convert.ToString(objSQLHelper.ExecuteScalar("SP_Web_Project_ApproveWbsTransaction", SQLHelper.Param("@WBTransId", WBTrans_id), SQLHelper.Param("@UserName", User_Name), SQLHelper.Param("@CompName", Comp_Name)))
    End Function

    Public Function GetLibrary(ByVal GUIDGetLib As Integer) As DataSet
        ' Returns every library result set for the GUID as a DataSet.
        Return objSQLHelper.ExecuteDataset("SP_Web_Project_GetLibrary", SQLHelper.Param("@GUID", GUIDGetLib))
    End Function

    Public Function GetProjectWBS(ByVal ProjNo As Integer, ByVal Parent As Integer) As DataTable
        ' Sends the project and parent number.
        Return objSQLHelper.ExecuteDataTable("SP_Web_Project_GetProjectWBS", SQLHelper.Param("@ProjNo", ProjNo), SQLHelper.Param("@Parent", Parent))
    End Function

    Public Function WBSReportField_InsertMultiple(ByVal Field_Id As String, ByVal Report_Id As Integer) As Integer
        ' Field_Id is a single String, so all fields the caller packs into it arrive in one call
        ' for the report.
        Return objSQLHelper.ExecuteInteger("SP_Web_Project_WBSReportField_InsertMultiple", SQLHelper.Param("@FieldId", Field_Id), SQLHelper.Param("@ReportId", Report_Id))
    End Function

    Public Function WBSReport_InsertMultiple(ByVal Report_Title As String, ByVal Report_FileName As String, ByVal Report_Status As Integer, ByVal Report_Type As Integer, ByVal GUID As Integer, ByVal Proc_Name As String) As Integer
        ' Sends the report title, file name, status, type, GUID and the name of the procedure the
        ' report uses.
        Return objSQLHelper.ExecuteInteger("SP_Web_Project_WBSReport_InsertMultiple", SQLHelper.Param("@ReportTitle", Report_Title), SQLHelper.Param("@ReportFileName", Report_FileName),
                                           SQLHelper.Param("@ReportStatus", Report_Status), SQLHelper.Param("@ReportType", Report_Type), SQLHelper.Param("@GUID", GUID), SQLHelper.Param("@ProcName", Proc_Name))
    End Function

    Public Function GetDrillDownData(ByVal FieldId As Integer, ByVal ProjNo As Integer, ByVal TaskNo As Integer, ByVal TreeId As String, ByVal FromDate As String, ByVal ToDate As String, ByVal UserName As String, ByVal CompName As String, ByVal MATLABNo As Integer) As DataTable
        ' Dates are Strings here and are passed on without parsing, along with field, project,
        ' task, tree id, user, computer and material/labour number.
        Return objSQLHelper.ExecuteDataTable("SP_Web_Project_GetDrillDownData", SQLHelper.Param("@FieldId", FieldId), SQLHelper.Param("@ProjNo", ProjNo), SQLHelper.Param("@TaskNo", TaskNo),
                                             SQLHelper.Param("@TreeId", TreeId), SQLHelper.Param("@FromDate", FromDate), SQLHelper.Param("@ToDate", ToDate), SQLHelper.Param("@UserName", UserName),
                                             SQLHelper.Param("@CompName", CompName), SQLHelper.Param("@MatLabNo", MATLABNo))
    End Function

    Public Function GetReportFieldId(ByVal Field_Caption As String, ByVal Report_Id As Integer) As DataTable
        ' Looks up by caption within a report.
        Return objSQLHelper.ExecuteDataTable("SP_Web_Project_GetReportFieldId", SQLHelper.Param("@FieldCaption", Field_Caption), SQLHelper.Param("@ReportId", Report_Id))
    End Function

    Public Function GetTaskDetails(ByVal TaskId As Integer) As DataTable
        ' Task rows for one task id.
        Return objSQLHelper.ExecuteDataTable("SP_Web_Project_GetTaskDetails", SQLHelper.Param("@TaskId", TaskId))
    End Function

    Public Function GetMaterialDetails(ByVal TaskId As Integer) As DataTable
        ' Overload taking only a task id. The two-argument overload below calls a different
        ' procedure.
        Return objSQLHelper.ExecuteDataTable("SP_Web_Project_GetMaterialDetails", SQLHelper.Param("@TaskId", TaskId))
    End Function

    Public Function GetMaterialDetails(ByVal TaskNo As Integer, ByVal MaterialId As Integer) As DataTable
        ' Chosen when a material id is also given, and sent to the task-material procedure.
        Return objSQLHelper.ExecuteDataTable("SP_Web_Project_GetMaterialDetails_TaskMaterial", SQLHelper.Param("@TaskNo", TaskNo), SQLHelper.Param("@MaterialId", MaterialId))
    End Function

    Public Function SaveMaterialForTask_ML(ByVal username As String, ByVal taskno As Integer, ByVal mLibNo As Integer, ByVal materialname As String, ByVal txtQuantity As String, ByVal txtRate As String, ByVal ddlmaterialGroupvariable As Integer, ByVal ddlmaterialvariable As Integer, ByVal ddlmaterialvcat1variable As Integer, ByVal ddlunitvariable As Integer, ByVal ddlstorevariable As Integer) As Integer
        ' Quantity and rate arrive as Strings and are passed on as that text; no parsing happens
        ' in this method. The drop-down values go out as group, material, category, unit and store
        ' numbers.
        Return objSQLHelper.ExecuteInteger("SP_Web_Project_SaveMaterialForTask_ML", SQLHelper.Param("@UserName", username), SQLHelper.Param("@TaskNo", taskno), SQLHelper.Param("@LibNo", mLibNo),
                                           SQLHelper.Param("@MaterialName", materialname), SQLHelper.Param("@Quantity", txtQuantity), SQLHelper.Param("@Rate", txtRate),
                                           SQLHelper.Param("@MaterialGroupNo", ddlmaterialGroupvariable), SQLHelper.Param("@MaterialNo", ddlmaterialvariable), SQLHelper.Param("@MaterialCategoryNo", ddlmaterialvcat1variable),
                                           SQLHelper.Param("@UnitNo", ddlunitvariable), SQLHelper.Param("@StoreNo", ddlstorevariable))
    End Function

    Public Function SaveTask_ML(ByVal username As String, ByVal taskno As Integer, ByVal txtQuantity As String, ByVal txtRate As String, ByVal ddlmaterialvariable As Integer, ByVal ddlstorevariable As Integer) As Integer
        ' Saves quantity and rate as text for an existing material and store on a task, without
        ' the naming and category fields of SaveMaterialForTask_ML.
        Return objSQLHelper.ExecuteInteger("SP_Web_Project_SaveTask_ML", SQLHelper.Param("@UserName", username), SQLHelper.Param("@TaskNo", taskno), SQLHelper.Param("@Quantity", txtQuantity),
                                           SQLHelper.Param("@Rate", txtRate), SQLHelper.Param("@MaterialNo", ddlmaterialvariable), SQLHelper.Param("@StoreNo", ddlstorevariable))
    End Function

    Public Function GetMaterialDetailsByMaterialID(ByVal TaskId As Integer, ByVal MaterialId As Integer) As DataTable
        ' Sends task and material ids.
        Return objSQLHelper.ExecuteDataTable("SP_Web_Project_GetMaterialDetailsByMaterialID", SQLHelper.Param("@TaskId", TaskId), SQLHelper.Param("@MaterialId", MaterialId))
    End Function

    Public Function GetMaterial_GridData(ByVal TaskId As Integer) As List(Of MaterialGrid)
        ' Builds one MaterialGrid per returned row, in row order.
        Dim lstMaterial As New List(Of MaterialGrid)
        For Each dr As DataRow In objSQLHelper.ExecuteDataTable("SP_Web_Project_GetMaterial_GridData", SQLHelper.Param("@TaskId", TaskId)).Rows
            ' Material_No, Qty and Rate are assigned from the raw Object and go through Visual
            ' Basic's conversion to each property's type. The name columns go through ToString. A
            ' missing column name throws ArgumentException.
            lstMaterial.Add(New MaterialGrid With {.Material_No = dr("Material_No"), .Mat_Name = dr("Mat_Name").ToString, .Qty = dr("Qty"), .Rate = dr("Rate"),
                                                   .Unit_Name = dr("Unit_Name").ToString, .MCat_Name = dr("MCat_Name").ToString})
        Next
        ' Returns an empty list when the procedure returns no rows.
        Return lstMaterial
    End Function

    Public Function GetTask_GridData(ByVal TaskId As Integer) As List(Of Task_Details)
        ' Builds one Task_Details per returned row, in row order.
        Dim lstTask As New List(Of Task_Details)
        For Each dr As DataRow In objSQLHelper.ExecuteDataTable("SP_Web_Project_GetTask_GridData", SQLHelper.Param("@TaskId", TaskId)).Rows
            ' Numeric columns are assigned as raw Objects and converted to the property types,
            ' while text columns use ToString. Every named column must be present in the result.
            lstTask.Add(New Task_Details With {.TaskNo = dr("TaskNo"), .TaskNm = dr("TaskNm").ToString, .Tree_Id = dr("Tree_Id").ToString, .Item_No = dr("Item_No"), .Item_Name = dr("Item_Name").ToString,
                                               .Item_Type = dr("Item_Type").ToString, .Qty_Required = dr("Qty_Required"), .Price_Expected = dr("Price_Expected"), .Amount = dr("Amount")})
        Next
        ' Returns an empty list when no rows come back.
        Return lstTask
    End Function

    Public Function DeleteWbsTransaction(ByVal WBTrans_id As Integer) As String
        ' Returns the procedure's scalar as text, like ApproveWbsTransaction.
        Return Convert.ToString(objSQLHelper.ExecuteScalar("SP_Web_Project_DeleteWbsTransaction", SQLHelper.Param("@WBTransId", WBTrans_id)))
    End Function

    Public Function GetWBSBudgetDetails(ByVal WB_Id As Integer) As DataTable
        ' Sends only the WB id.
        Return objSQLHelper.ExecuteDataTable("SP_Web_Project_GetWBSBudgetDetails", SQLHelper.Param("@WBId", WB_Id))
    End Function

    Public Function GetCloseWBSBudgetDetails(ByVal WB_Id As Integer) As DataTable
        ' Same WB id key as GetWBSBudgetDetails, sent to the procedure for closed budgets.
        Return objSQLHelper.ExecuteDataTable("SP_Web_Project_GetCloseWBSBudgetDetails", SQLHelper.Param("@WBId", WB_Id))
    End Function

    Public Function GetReftypeMaster(ByVal Type As Integer) As DataTable
        ' Master rows for one type.
        Return objSQLHelper.ExecuteDataTable("SP_Web_Project_GetReftypeMaster", SQLHelper.Param("@Type", Type))
    End Function

    Public Function GetAllProjectsWithPaging(ByVal RoleId As String, ByVal intCurrentPageIndex As Integer, ByVal intPageSize As Integer, ByVal ProjNM As String, ByVal GUID As Integer, ByVal UserId As String) As DataSet
        ' Same parameters as GetAllProjects, sent to the paging procedure.
        Return objSQLHelper.ExecuteDataset("SP_Web_Project_GetAllProjectsWithPaging", SQLHelper.Param("@RoleId", RoleId), SQLHelper.Param("@PageIndex", intCurrentPageIndex), SQLHelper.Param("@PageSize", intPageSize),
                                           SQLHelper.Param("@ProjNM", ProjNM), SQLHelper.Param("@GUID", GUID), SQLHelper.Param("@UserId", UserId))
    End Function

    Public Function UpdateChkStatus(ByVal ProjNo As String, ByVal UseBudgetLock As String, ByVal GUID As String, ByVal username As String, ByVal hostname As String) As Integer
        ' Every id parameter is a String here, including ProjNo and GUID, unlike the Integer ids
        ' in the other methods.
        Return objSQLHelper.ExecuteInteger("SP_Web_Project_UpdateChkStatus", SQLHelper.Param("@ProjNo", ProjNo), SQLHelper.Param("@UseBudgetLock", UseBudgetLock), SQLHelper.Param("@GUID", GUID),
                                           SQLHelper.Param("@UserName", username), SQLHelper.Param("@HostName", hostname))
    End Function

    Public Function GetTranscationBrowseData(ByVal TransactionBrowse As BudgetTransaction) As DataSet
        ' Sends nine filter and paging values from the BudgetTransaction object and returns every
        ' result set.
        Return objSQLHelper.ExecuteDataset("SP_Web_Project_GetTranscationBrowseData", SQLHelper.Param("@ProjectNo", TransactionBrowse.ProjectNo), SQLHelper.Param("@TreeNo", TransactionBrowse.TreeNo),
                                           SQLHelper.Param("@TransactionType", TransactionBrowse.TransactionType), SQLHelper.Param("@ConsumptionType", TransactionBrowse.ConsumptionType),
                                           SQLHelper.Param("@Status", TransactionBrowse.Status), SQLHelper.Param("@FromDate", TransactionBrowse.FromDate), SQLHelper.Param("@ToDate", TransactionBrowse.ToDate),
                                           SQLHelper.Param("@PageIndex", TransactionBrowse.PageIndex), SQLHelper.Param("@PageSize", TransactionBrowse.PageSize))
    End Function

    ''' <summary>
    ''' Runs the report procedure the caller names (e.g. HighriseReports..SP_ENGG_ExpRpt_ProjectList): the 4-table export layout.
    ''' </summary>
    Public Function SP_ExportEngineeringProjectList_Reports(ByVal GUID As Integer, ByVal SearchName As String, ByVal PageNo As Integer, ByVal SPName As String) As DataSet
        ' The procedure name is the caller's SPName. Only @GUID, @SearchName and @PageNo are sent,
        ' so any procedure named here must accept those three.
        Return objSQLHelper.ExecuteDataset(SPName, SQLHelper.Param("@GUID", GUID), SQLHelper.Param("@SearchName", SearchName), SQLHelper.Param("@PageNo", PageNo))
    End Function
End Class
