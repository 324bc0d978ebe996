' Gives callers project, WBS budget, report, material and task operations by passing each call to
' a new DataAccessLayer.ProjectDL and returning its DataTable, DataSet, list, Integer or String
' result unchanged. Entity objects from HighriseEntityFramework, such as Project, WBSBudget and
' BudgetTransaction, are passed through whole. CheckProjectNameAvailable is the only method that
' interprets a result: it turns a row count into a Boolean. No fields are kept, so the order of
' calls does not matter here, and exceptions from the data layer reach the caller directly.
Imports DataAccessLayer
Imports HighriseEntityFramework
Public Class ProjectBL

    ''' <summary>
    ''' Passes the whole Project object and the copy arguments as given; nothing here checks that
    ''' CopyFromPrj is set when IsCopyPrj is nonzero.
    ''' </summary>
    Public Function InsertUpdateProject(ByVal objProject As Project, ByVal UserName As String, ByVal GUID As Integer, ByVal IsCopyPrj As Integer, ByVal CopyFromPrj As Integer, ByVal CompNm As String) As Integer
        Dim objProjectDL = New ProjectDL()
        Return objProjectDL.InsertUpdateProject(objProject, UserName, GUID, IsCopyPrj, CopyFromPrj, CompNm)
    End Function

    ''' <summary>
    ''' RoleId is a String while the other identifiers are Integers, so role values are forwarded as
    ''' text with no conversion.
    ''' </summary>
    Public Function UserRightsInsertUpdate_ByRoleID(ByVal UserRight_Id As Integer, ByVal RoleId As String, ByVal RightType As Integer, ByVal RefId As Integer, ByVal RightId As Integer, ByVal Right As Integer, ByVal Remark As String) As Integer
        Dim objProjectDL = New ProjectDL()
        Return objProjectDL.UserRightsInsertUpdate_ByRoleID(UserRight_Id, RoleId, RightType, RefId, RightId, Right, Remark)
    End Function

    Public Function CheckProjectIsUsed(ByVal intProjectNo As Integer) As DataTable
        Dim objProjectDL = New ProjectDL()
        Return objProjectDL.CheckProjectIsUsed(intProjectNo)
    End Function

    ''' <summary>
    ''' DeleteProject does not call CheckProjectIsUsed, so any check for usage before deleting must
    ''' be done by the caller or by the data layer.
    ''' </summary>
    Public Function DeleteProject(ByVal intProjectNo As Integer, ByVal RoleId As String, ByVal UserId As String) As Integer
        Dim objProjectDL = New ProjectDL()
        Return objProjectDL.DeleteProject(intProjectNo, RoleId, UserId)
    End Function

    Public Function GetProjectDetails(ByVal intProjectNo As Integer) As DataTable
        Dim objProjectDL = New ProjectDL()
        Return objProjectDL.GetProjectDetails(intProjectNo)
    End Function
    Public Function GetProjectMasterData(ByVal GUID As Integer) As DataSet
        Dim objProjectDL = New ProjectDL()
        Return objProjectDL.GetProjectMasterData(GUID)
    End Function
    ''' <summary>
    ''' GUID has no ByVal keyword, but Visual Basic passes parameters by value by default, so it
    ''' behaves like the other parameters.
    ''' </summary>
    Public Function GetProjectAsPerLibrary(ByVal LibNo As Integer, ByVal RoleId As String, ByVal UserId As String, GUID As Integer) As DataTable
        Dim objProjectDL As New ProjectDL()
        Return objProjectDL.GetProjectAsPerLibrary(LibNo, RoleId, UserId, GUID)
    End Function
    ''' <summary>
    ''' The page index and page size are not range-checked here, so a zero or negative page size
    ''' reaches the data layer as given.
    ''' </summary>
    Public Function GetAllProjects(ByVal RoleId As String, ByVal intCurrentPageIndex As Integer, ByVal intPageSize As Integer, ByVal ProjNM As String, ByVal GUID As Integer, ByVal UserId As String) As DataSet
        Dim objProjectDL = New ProjectDL()
        Return objProjectDL.GetAllProjects(RoleId, intCurrentPageIndex, intPageSize, ProjNM, GUID, UserId)
    End Function
    Public Function GetProjectList(ByVal RoleId As String, ByVal GUID As Integer, ByVal UserId As String) As DataTable
        Dim objProjectDL = New ProjectDL()
        Return objProjectDL.GetProjectList(RoleId, GUID, UserId)
    End Function

    ''' <summary>
    ''' Takes the project id as a String, unlike most methods in this class, which take project
    ''' numbers as Integer.
    ''' </summary>
    Public Function GetBaseLineVersionList(ByVal Projectid As String) As DataTable
        Dim objProjectDL = New ProjectDL()
        Return objProjectDL.GetBaseLineVersionList(Projectid)
    End Function
    Public Function GetProjectLineVersionList(ByVal Projectid As String) As DataTable
        Dim objProjectDL = New ProjectDL()
        Return objProjectDL.GetProjectLineVersionList(Projectid)
    End Function

    Public Function GetReportList(ByVal Type As Integer, ByVal GUID As Integer) As DataTable
        Dim objProjectDL = New ProjectDL()
        Return objProjectDL.GetReportList(Type, GUID)
    End Function
    Public Function GetLibraryCurrent(ByVal strUserName As String, ByVal ProjNo As Integer, ByVal GUID As Integer) As DataTable
        Dim objProjectDL = New ProjectDL()
        Return objProjectDL.GetLibraryCurrent(strUserName, ProjNo, GUID)
    End Function
    ''' <summary>
    ''' Returns True when the lookup for this name and GUID returns at least one row, and False when
    ''' it returns none; callers must read the Boolean with exactly that meaning.
    ''' </summary>
    Public Function CheckProjectNameAvailable(ByVal projName As String, ByVal GUID As Integer) As Boolean
        Dim objProjectDL = New ProjectDL()
        Dim dt = New DataTable()
        dt = objProjectDL.CheckProjectNameAvailable(projName, GUID)
        ' For example, a lookup that returns two rows gives True and one that returns zero rows
        ' gives False; if the data layer returned Nothing, reading Rows would throw
        ' NullReferenceException.
        If dt.Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function LastProjectSaved(ByVal Projnm As String, ByVal GUID As Integer) As DataTable
        Dim objProjectDL = New ProjectDL()
        Return objProjectDL.LastProjectSaved(Projnm, GUID)
    End Function

    ''' <summary>
    ''' The source tree id is a String while the new parent and target project are Integers;
    ''' Copy_With_Rate is an integer flag forwarded unchanged, and its values are interpreted by the
    ''' data layer.
    ''' </summary>
    Public Function ProjectWBSCopyPaste(ByVal OldTree_Id As String, ByVal NewParent As Integer, ByVal ToProjectNo As Integer, ByVal Reason_id As Integer, ByVal Edit_Remark As String, ByVal UserNm As String, ByVal CompNm As String, ByVal Copy_With_Rate As Integer) As Integer
        Dim objProjectDL = New ProjectDL()
        Return objProjectDL.ProjectWBSCopyPaste(OldTree_Id, NewParent, ToProjectNo, Reason_id, Edit_Remark, UserNm, CompNm, Copy_With_Rate)
    End Function
    Public Function GetEstimateVersionDetails(ByVal ProjNo As Integer, ByVal TaskNo As Integer, ByVal SelectType As Integer, ByVal LibItemNo As Integer) As DataTable
        Dim objProjectDL = New ProjectDL()
        Return objProjectDL.GetEstimateVersionDetails(ProjNo, TaskNo, SelectType, LibItemNo)
    End Function
    ''' <summary>
    ''' FromDate and ToDate are typed as Date here, so callers must supply valid dates, whereas
    ''' GetDrillDownData takes its dates as Strings.
    ''' </summary>
    Public Function GetBudgetProcessDetails(ByVal ProjNo As Integer, ByVal Parent As Integer, ByVal Type As Integer, ByVal Level As Integer, ByVal FromDate As Date, ByVal ToDate As Date, ByVal UserNm As String, ByVal HostNm As String, ByVal SelectType As Integer, ByVal Report_id As Integer) As DataTable
        Dim objProjectDL = New ProjectDL()
        Return objProjectDL.GetBudgetProcessDetails(ProjNo, Parent, Type, Level, FromDate, ToDate, UserNm, HostNm, SelectType, Report_id)
    End Function
    ''' <summary>
    ''' Forwards only the project number and parent, with none of the date, user or report arguments
    ''' of GetBudgetProcessDetails.
    ''' </summary>
    Public Function GetBudgetProcessDetails_Test(ByVal ProjNo As Integer, ByVal Parent As Integer) As DataTable
        Dim objProjectDL = New ProjectDL()
        Return objProjectDL.GetBudgetProcessDetails_Test(ProjNo, Parent)
    End Function
    Public Function LoadAllocateHistory(ByVal taskno As Integer, ByVal transtype As Integer) As DataTable
        Dim objProjectDL = New ProjectDL()
        Return objProjectDL.LoadAllocateHistory(taskno, transtype)
    End Function

    Public Function LoadTemplates(ByVal GUID As Integer) As DataTable
        Dim objProjectDL = New ProjectDL()
        Return objProjectDL.LoadTemplates(GUID)
    End Function

    Public Function LoadPopUpTemplateData(ByVal ReportID As Integer) As DataTable
        Dim objProjectDL = New ProjectDL()
        Return objProjectDL.LoadPopUpTemplateData(ReportID)
    End Function

    Public Function GetTaskBudgetDetails(ByVal ProjNo As Integer, ByVal TaskNo As Integer) As DataTable
        Dim objProjectDL = New ProjectDL()
        Return objProjectDL.GetTaskBudgetDetails(ProjNo, TaskNo)
    End Function
    ''' <summary>
    ''' VersionNos is a single String that is forwarded unsplit; any list it contains is parsed by
    ''' the data layer.
    ''' </summary>
    Public Function GetTaskBudgetDetailsTree(ByVal ProjNo As Integer, ByVal TaskNo As Integer, ByVal mode As Integer, ByVal VersionNos As String) As DataTable
        Dim objProjectDL = New ProjectDL()
        Return objProjectDL.GetTaskBudgetDetailsTree(ProjNo, TaskNo, mode, VersionNos)
    End Function
    Public Function SP_Web_GetTaskBudgetDetails_identification(ByVal ProjNo As Integer, ByVal TaskNo As Integer) As DataTable
        Dim objProjectDL = New ProjectDL()
        Return objProjectDL.SP_Web_GetTaskBudgetDetails_identification(ProjNo, TaskNo)
    End Function
    ''' <summary>
    ''' Returns the data layer's String result rather than an Integer, so callers must compare text
    ''' to interpret the outcome.
    ''' </summary>
    Public Function WBSBudgetTrans_InsertUpdate(ByVal objProject As WBSBudget) As String
        Dim objProjectDL = New ProjectDL()
        Return objProjectDL.WBSBudgetTrans_InsertUpdate(objProject)
    End Function

    Public Function GetWBSTransaction(ByVal TaskNo As Integer, ByVal Trans_Type As Integer) As DataTable
        Dim objProjectDL = New ProjectDL()
        Return objProjectDL.GetWBSTransaction(TaskNo, Trans_Type)
    End Function
    ''' <summary>
    ''' Like DeleteWbsTransaction, returns a String from the data layer that the caller has to
    ''' interpret.
    ''' </summary>
    Public Function ApproveWbsTransaction(ByVal WBTrans_id As Integer, ByVal User_Name As String, ByVal Comp_Name As String) As String
        Dim objProjectDL = New ProjectDL()
        Return objProjectDL.ApproveWbsTransaction(WBTrans_id, User_Name, Comp_Name)
    End Function

    Public Function GetLibrary(ByVal GUIDGetLib As Integer) As DataSet
        Dim objProjectDL = New ProjectDL()
        Return objProjectDL.GetLibrary(GUIDGetLib)
    End Function
    Public Function GetProjectWBS(ByVal ProjNo As Integer, ByVal Parent As Integer) As DataTable
        Dim objProjectDL = New ProjectDL()
        Return objProjectDL.GetProjectWBS(ProjNo, Parent)
    End Function
    ''' <summary>
    ''' Field_Id is one String that is forwarded as a whole, so splitting it into several fields
    ''' happens in the data layer if at all.
    ''' </summary>
    Public Function WBSReportField_InsertMultiple(ByVal Field_Id As String, ByVal Report_Id As Integer) As Integer
        Dim objProjectDL = New ProjectDL()
        Return objProjectDL.WBSReportField_InsertMultiple(Field_Id, Report_Id)
    End Function
    Public Function WBSReport_InsertMultiple(ByVal Report_Title As String, ByVal Report_FileName As String, ByVal Report_Status As Integer, ByVal Report_Type As Integer, ByVal GUID As Integer, ByVal Proc_Name As String) As Integer
        Dim objProjectDL = New ProjectDL()
        Return objProjectDL.WBSReport_InsertMultiple(Report_Title, Report_FileName, Report_Status, Report_Type, GUID, Proc_Name)
    End Function

    ''' <summary>
    ''' FromDate and ToDate are Strings here and are not parsed, so any date format problem shows up
    ''' only in the data layer.
    ''' </summary>
    Public Function GetDrillDownData(ByVal FieldId As Integer, ByVal ProjNo As Integer, ByVal TaskNo As Integer, ByVal TreeId As String, ByVal FromDate As String, ByVal ToDate As String, ByVal UserName As String, ByVal CompName As String, ByVal MATLABNo As Integer) As DataTable
        Dim objProjectDL = New ProjectDL()
        Return objProjectDL.GetDrillDownData(FieldId, ProjNo, TaskNo, TreeId, FromDate, ToDate, UserName, CompName, MATLABNo)
    End Function
    Public Function GetReportFieldId(ByVal Field_Caption As String, ByVal Report_Id As Integer) As DataTable
        Dim objProjectDL = New ProjectDL()
        Return objProjectDL.GetReportFieldId(Field_Caption, Report_Id)
    End Function

    Public Function GetTaskDetails(ByVal TaskId As Integer) As DataTable
        Dim objProjectDL = New ProjectDL()
        Return objProjectDL.GetTaskDetails(TaskId)
    End Function
    ''' <summary>
    ''' Overloaded with the two-argument GetMaterialDetails below; Visual Basic picks the version by
    ''' argument count, and this one takes only the task id.
    ''' </summary>
    Public Function GetMaterialDetails(ByVal TaskId As Integer) As DataTable
        Dim objProjectDL = New ProjectDL()
        Return objProjectDL.GetMaterialDetails(TaskId)
    End Function
    ''' <summary>
    ''' Quantity and rate arrive as text and are not converted or validated here, so a value such as
    ''' an empty string reaches the data layer unchanged.
    ''' </summary>
    Public Function SaveMaterialForTask_ML(ByVal username As String, ByVal taskno As Integer, ByVal mLibNo As Integer, ByVal materialname As String, ByVal txtQuantity As String, ByVal txtRate As String, ByVal ddlmaterialGroupvariable As Integer, ByVal ddlmaterialvariable As Integer, ByVal ddlmaterialvcat1variable As Integer, ByVal ddlunitvariable As Integer, ByVal ddlstorevariable As Integer) As Integer
        Dim objProjectDL = New ProjectDL()
        Return objProjectDL.SaveMaterialForTask_ML(username, taskno, mLibNo, materialname, txtQuantity, txtRate, ddlmaterialGroupvariable, ddlmaterialvariable, ddlmaterialvcat1variable, ddlunitvariable, ddlstorevariable)
    End Function
    Public Function SaveTask_ML(ByVal username As String, ByVal taskno As Integer, ByVal txtQuantity As String, ByVal txtRate As String, ByVal ddlmaterialvariable As Integer, ByVal ddlstorevariable As Integer) As Integer
        Dim objProjectDL = New ProjectDL()
        Return objProjectDL.SaveTask_ML(username, taskno, txtQuantity, txtRate, ddlmaterialvariable, ddlstorevariable)
    End Function
    ''' <summary>
    ''' Two-argument overload that narrows the lookup by MaterialId as well as TaskNo.
    ''' </summary>
    Public Function GetMaterialDetails(ByVal TaskNo As Integer, ByVal MaterialId As Integer) As DataTable
        Dim objProjectDL = New ProjectDL()
        Return objProjectDL.GetMaterialDetails(TaskNo, MaterialId)
    End Function
    Public Function GetMaterialDetailsByMaterialID(ByVal TaskId As Integer, ByVal MaterialId As Integer) As DataTable
        Dim objProjectDL = New ProjectDL()
        Return objProjectDL.GetMaterialDetailsByMaterialID(TaskId, MaterialId)
    End Function
    ''' <summary>
    ''' Returns a typed List(Of MaterialGrid) built by the data layer instead of a DataTable, so
    ''' callers bind to properties rather than column names.
    ''' </summary>
    Public Function GetMaterial_GridData(ByVal TaskId As Integer) As List(Of MaterialGrid)
        Dim objProjectDL = New ProjectDL()
        Return objProjectDL.GetMaterial_GridData(TaskId)
    End Function
    ''' <summary>
    ''' Returns a typed List(Of Task_Details) in the same way as GetMaterial_GridData.
    ''' </summary>
    Public Function GetTask_GridData(ByVal TaskId As Integer) As List(Of Task_Details)
        Dim objProjectDL = New ProjectDL()
        Return objProjectDL.GetTask_GridData(TaskId)
    End Function
    ''' <summary>
    ''' Returns the data layer's String result, the same kind of result as ApproveWbsTransaction.
    ''' </summary>
    Public Function DeleteWbsTransaction(ByVal WBTrans_id As Integer) As String
        Dim objProjectDL = New ProjectDL()
        Return objProjectDL.DeleteWbsTransaction(WBTrans_id)
    End Function
    Public Function GetWBSBudgetDetails(ByVal WB_Id As Integer) As DataTable
        Dim objProjectDL = New ProjectDL()
        Return objProjectDL.GetWBSBudgetDetails(WB_Id)
    End Function
    Public Function GetCloseWBSBudgetDetails(ByVal WB_Id As Integer) As DataTable
        Dim objProjectDL = New ProjectDL()
        Return objProjectDL.GetCloseWBSBudgetDetails(WB_Id)
    End Function
    Public Function GetReftypeMaster(ByVal Type As Integer) As DataTable
        Dim objProjectDL = New ProjectDL()
        Return objProjectDL.GetReftypeMaster(Type)
    End Function
    ''' <summary>
    ''' Has the same signature as GetAllProjects but calls a different ProjectDL method, so the two
    ''' can return differently shaped DataSets.
    ''' </summary>
    Public Function GetAllProjectsWithPaging(ByVal RoleId As String, ByVal intCurrentPageIndex As Integer, ByVal intPageSize As Integer, ByVal ProjNM As String, ByVal GUID As Integer, ByVal UserId As String) As DataSet
        Dim objProjectDL = New ProjectDL()
        Return objProjectDL.GetAllProjectsWithPaging(RoleId, intCurrentPageIndex, intPageSize, ProjNM, GUID, UserId)
    End Function
    ''' <summary>
    ''' Every argument, including ProjNo and GUID, is a String, so any conversion to numbers happens
    ''' in the data layer.
    ''' </summary>
    Public Function UpdateChkStatus(ByVal ProjNo As String, ByVal UseBudgetLock As String, ByVal GUID As String, ByVal username As String, ByVal hostname As String) As Integer
        Dim objProjectDL = New ProjectDL()
        Return objProjectDL.UpdateChkStatus(ProjNo, UseBudgetLock, GUID, username, hostname)
    End Function

    ''' <summary>
    ''' Passes the whole BudgetTransaction object, so whatever filters it holds are read by the data
    ''' layer and not here.
    ''' </summary>
    Public Function GetTranscationBrowseData(ByVal TransactionBrowse As BudgetTransaction) As DataSet
        Dim objProjectDL = New ProjectDL()
        Return objProjectDL.GetTranscationBrowseData(TransactionBrowse)
    End Function
End Class
