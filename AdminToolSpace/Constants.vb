' Gathers the web admin tool's fixed values: image paths, grid paging numbers, user messages,
' dropdown placeholders, landing page names, and enums for modules, processes, task statuses, page
' kinds and library actions. Several shared two-column lookup tables hold numeric codes that run
' parallel to those enums. The values are read through the class name, because its constructor is
' private. A separate module supplies FormatAmount, which turns a numeric string into currency
' text for a culture picked by a session value, and falls back to the raw input if any step
' throws.
Imports Microsoft.VisualBasic
Imports System.Reflection
Imports System.Web
Imports Globalization = System.Globalization

Namespace Global

Public Class Constants

    Public Const CompanyImageLogofile = "Images\GetImageHandler.png"
    Public Const Alert_PopUp As Integer = 3

    Public Const GRID_PAGE_SIZE As Integer = 10
    Public Const GRID_FIRST_PAGE As Integer = 1
    Public Const GRID_NONACTIVE_PAGES As Integer = 9
    ''' <summary>
    ''' GRID_FIRST_PAGE counts from 1, while an ASP.NET grid PageIndex counts from 0. Adding this
    ''' difference turns index 0 into page 1, and subtracting it turns page 3 back into index 2.
    ''' </summary>
    Public Const GRID_PAGEINDEX_PAGENUMBER_DIFFERENCE As Integer = 1

    Public Const ZERO As Integer = 0

    ''' <summary>
    ''' The private constructor means nothing can create an instance of Constants, so every member
    ''' is reached as Constants.Name.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Equipment and Library share the value 19, so comparisons cannot tell them apart, and
    ''' ToString or Enum.Parse of 19 yields only one of the two names. DocTypes below uses the same
    ''' 19 and 23 codes as strings.
    ''' </summary>
    Public Enum DocTypeID
        Equipment = 19
        Library = 19
        Material = 20
        MSPXML = 21
        Engineering_Task = 23
        QCCompletion = 50
    End Enum

    Public Const IMGPATH_LABOUR As String = "~\Images\Labour.png"
    Public Const IMGPATH_LABOURGROUP As String = "~\Images\labour-Group.png"
    Public Const IMGPATH_MATERIAL As String = "~\Images\Material.png"
    Public Const IMGPATH_MATERIALGROUP As String = "~\Images\Material-Group.png"
    Public Const IMGPATH_EQUIPMENT As String = "~\Images\Equipments.png"
    Public Const IMGPATH_EQUIPMENTGROUP As String = "~\Images\Equipments-Group.png"
    Public Const IMGPATH_QUALITYCHECK As String = "~\Images\quality-check.png"
    Public Const IMGPATH_QUALITYCHECKGROUP As String = "~\Images\quality-check-group.png"

    Public Const ReportPath As String = "~\Reports\"

    Public Const DEFAULT_PROJECT_NO As Integer = 0
    Public Const ROOT_NODE_NO As Integer = 0
    Public Const ROOT_NODE_TREEID As String = "0"
    Public Const DEFAULT_PREV_NEXT_NODE_NO As Integer = -1
    Public Const IMGPATH_TASKGROUP As String = "~\Images\Task-group.png"
    Public Const IMGPATH_TASK As String = "~\Images\Task-Tentative.png"
    Public Const IMGPATH_TASK_NORMAL As String = "~\Images\Task-Normal.png"
    Public Const IMGPATH_TASK_CONFIRM As String = "~\Images\Task-Confirm.png"
    Public Const IMGPATH_TASK_STARTED As String = "~\Images\Task-Started.png"
    Public Const IMGPATH_TASK_COMPLETED As String = "~\Images\Task-Completed.png"

    ''' <summary>
    ''' Column 0 holds the icon path and column 1 the status code. The Integer literals become the
    ''' strings "1" to "5" in this String array, and they follow enmTaskStatus, so Started (4) pairs
    ''' with IMGPATH_TASK_STARTED. The field is Shared and not ReadOnly, so one copy serves the
    ''' whole application domain and any code can overwrite its cells.
    ''' </summary>
    Public Shared IMAGEPATH_TASK_STATUSWISE As String(,) = {{IMGPATH_TASK, 1}, {IMGPATH_TASK_NORMAL, 2}, {IMGPATH_TASK_CONFIRM, 3}, {IMGPATH_TASK_STARTED, 4}, {IMGPATH_TASK_COMPLETED, 5}}
    ''' <summary>
    ''' This is a Shared field rather than a session value, so every user's requests in the
    ''' application domain read and write the same flag.
    ''' </summary>
    Public Shared ISTREENODESELECT As Boolean = False

    ''' <summary>
    ''' The columns are name, code and colour. The codes 1 to 5 match enmTaskStatus and are stored
    ''' as strings.
    ''' </summary>
    Public Shared TASK_STATUS As String(,) = {{"Tentative", 1, "White"}, {"Normal", 2, "Yellow"}, {"Confirm", 3, "Orange"}, {"Started", 4, "Green"}, {"Completed", 5, "Red"}}

    ''' <summary>
    ''' The codes here match enmReEstimateTypes one for one, e.g. "Labours" is 3 in both.
    ''' </summary>
    Public Shared REESTIMATE_TYPES As String(,) = {{"All", 1}, {"Materials", 2}, {"Labours", 3}, {"Equipments", 4}, {"Task", 5}}

    Public Const errmsg_LOGIN_ERROR As String = "Invalid username/password."
    ''' <summary>
    ''' The text carries inline HTML markup, so it has to reach the response unencoded;
    ''' HTML-encoding it would show the tags as literal text.
    ''' </summary>
    Public Const errmsg_ErrorInErrorHandler As String = "<h1 style=""font-family: Arial, Helvetica, sans-serif; font-size: 14px; font-weight: bold; color: #FF0000"">Error in Application</h1> "
    Public Const errmsg_ErrorInErrorHandlingService As String = "Error in Error Handling Service"
    Public Const errmsg_NODE_NOT_SELECTED As String = "Please select a node."
    Public Const errmsg_LABOUR_ALREADY_EXISTS As String = "Name already exists."
    Public Const errmsg_CANNOT_DELETE_LABOURGROUP As String = "There are groups or labours below this group. Cannot delete."
    Public Const errmsg_CANNOT_DELETE_LABOUR As String = "This labour is being used elsewhere. Cannot delete."
    Public Const errmsg_ERROR_SAVING_RECORD As String = "There was an error while saving the record."
    Public Const errmsg_ERROR_DELETING_RECORD As String = "There was an error while deleting the record."
    Public Const errmsg_TASK_NOT_SELECTED As String = "Please select at least one task."
    Public Const errmsg_SELECT_NODE_TO_COPY As String = "Please select a node to 'Copy'."
    Public Const errmsg_SELECT_NODE_TO_PASTE_INTO As String = "Please select a node to 'Paste' into."
    Public Const errmsg_SELECT_NODE_TO_CUT As String = "Please select a node to 'Cut'."
    Public Const errmsg_CUT_PASTE_NOT_SUPPORTED_ACROSS_PROJECTS As String = "Cut-Paste operation is not supported across projects."
    Public Const errmsg_SELECT_TASKGROUP_TO_PASTE_INTO As String = "Please select a task group to 'paste' into."
    Public Const errmsg_CANNOT_MOVE_ACROSS_GROUPS As String = "To move task or group across groups use the 'cut-paste' operation."
    Public Const errmsg_TASK_OR_GROUP_NOT_SELECTED As String = "Please select at least one task or group."
    Public Const errmsg_PROJECT_NOT_SELECTED As String = "Please select a project."
    Public Const errmsg_SELECT_LIBRARY_ERROR As String = "Cannot add task group to task"
    Public Const errmsg_SELECT_LABOURGROUP_TO_PASTE_INTO As String = "Please select a labour group to 'paste' into."
    Public Const errmsg_CUT_PASTE_NOT_SUPPORTED_ACROSS_LIBRARIES As String = "Cut-paste operation is not supported across libraries."
    Public Const errmsg_COPY_PASTE_NOT_SUPPORTED_ACROSS_LIBRARIES As String = "Copy-paste operation is not supported across libraries."
    Public Const errmsg_SRC_AND_DEST_NODES_CANNOT_BE_SAME_FOR_CUTPASTE As String = "Please select a different node to 'paste' into."
    Public Const errmsg_SELECT_EQUIPMENTGROUP_TO_PASTE_INTO As String = "Please select a equipment group to 'paste' into."
    Public Const errmsg_SELECT_MATERIALGROUP_TO_PASTE_INTO As String = "Please select a Material group to 'paste' into."

    Public Const msg_RECORD_SAVED_SUCCESSFULLY As String = "Record saved successfully!"
    Public Const msg_RECORDS_SAVED_SUCCESSFULLY As String = "Record(s) saved successfully!"
    Public Const msg_RECORD_MODIFIED_SUCCESSFULLY As String = "Record modified successfully!"
    Public Const msg_RECORD_DELETED_SUCCESSFULLY As String = "Record deleted successfully!"
    Public Const msg_ENTER_DATA As String = "Please enter data"
    Public Const msg_RECORD_ADDED_SUCCESSFULLY As String = "Record added successfully!"
    Public Const msg_RECORD_APPROVED_SUCCESSFULLY As String = "Record approved successfully!"
    Public Const msg_DATA_UPDATED_SUCCESSFULLY As String = "Data updated successfully!"
    Public Const msg_Task_Rebuild_Succesfully As String = "Task Names are succefully Rebuilded as per Parent Group"

    Public Const OrgasationLogo As Integer = 54
    Public Const DEFAULT_DROPDOWN_TEXT As String = "--Select--"
    ''' <summary>
    ''' This is the value that goes with the DEFAULT_DROPDOWN_TEXT placeholder item, so a selected
    ''' value of 0 means nothing was picked.
    ''' </summary>
    Public Const DEFAULT_DROPDOWN_VALUE As Integer = 0
    Public Const DEFAULT_DROPDOWN_TEXT_EMPTY As String = ""
    Public Const DEFAULT_DROPDOWN_TEXT_SELECT_PROJECT As String = "--Select project--"
    Public Const DEFAULT_DROPDOWN_TEXT_SELECT_VERSION As String = "--Select version--"
    Public Const DEFAULT_REASON_TEXT_SELECT_REASON As String = "--Select reason--"
    Public Const DEFAULT_LOCATION_TEXT_SELECT_LOCATION As String = "--Select location--"

    ''' <summary>
    ''' Like the other "~" paths, this one is app-relative and must be resolved, e.g. with
    ''' ResolveUrl, before it is sent to a browser.
    ''' </summary>
    Public Const EXPAND_IMAGE_PATH As String = "~/Images/plus.gif"
    Public Const EXPAND_IMAGE_TOOLTIP As String = "Show charge details"
    Public Const COLLAPSE_IMAGE_PATH As String = "~/Images/minus.gif"
    Public Const COLLAPSE_IMAGE_TOOLTIP As String = "Hide charge details"

    Public Const DEFAULT_EDIT_REASON_DROPDOWN_VALUE As Integer = 1

    Public Shared DocTypes As String(,) = {{"Equipment", "19"}, {"Instrument Book", "8"}, {"Engineering Task", "23"}}
    ''' <summary>
    ''' Two value strings, " 2" and " 6", carry a leading space. Integer.Parse accepts them, but a
    ''' plain string comparison with "2" does not match.
    ''' </summary>
    Public Shared Material_Categories As String(,) = {{"Material Category 1", "1"}, {"Material Category 2", " 2"}, {"Material Category 3", "3"}, {"Material Category 4", "4"}, {"Material Category 5", "5"}, {"Material Category 6", " 6"}}
    ''' <summary>
    ''' Both the display text and the codes contain stray spaces, so trim the codes or compare them
    ''' as numbers.
    ''' </summary>
    Public Shared Category_Type As String(,) = {{"Category 1 ", "1"}, {" Category 2", " 2"}, {" Category 3", " 3"}}
    ''' <summary>
    ''' As above, "Latest Rate" has a code of " 2" with a leading space, and some display texts have
    ''' trailing spaces.
    ''' </summary>
    Public Shared Update_Library_Rate_List As String(,) = {{"None ", "1"}, {"Latest Rate  ", " 2"}, {"Lowest Rate", "3"}, {"Highest Rate", "4"}}
    ''' <summary>
    ''' The report codes 1 to 4 match enmBuiltUpReports, e.g. "Labour Cost Breakup" is 4 and
    ''' LabourCostBreakup is also 4.
    ''' </summary>
    Public Shared BUILTUP_REPORTS As String(,) = {{"Material Consumption BuiltUp Area Wise", 1}, {"Material Cost Breakup", 2}, {"Direct Cost Breakup for various Tasks", 3}, {"Labour Cost Breakup", 4}}

    ''' <summary>
    ''' 103 equals MODULE_LIST.Engineering and ModuleIdentity.Engineering.
    ''' </summary>
    Public Const MODULE_ID As Integer = 103
    Public Const MODULE_RIGTHS_TEXT As String = "You are not authorized person"

    ''' <summary>
    ''' Each landing page ends in "?", so a caller can append query-string pairs directly without
    ''' adding the separator.
    ''' </summary>
    Public Const Sales_Landing_Page As String = "Default.aspx?"
    Public Const Marketing_Landing_Page As String = "Default.aspx?"
    Public Const Engineering_Landing_Page As String = "Home.aspx?"
    Public Const Purchase_Landing_Page As String = "Home.aspx?"
    Public Const Site_Landing_Page As String = "Home.aspx?"
    Public Const AdminTool_Landing_Page As String = "Home.aspx?"
    Public Const WorkFlow_Landing_Page As String = "Token_Browse.aspx?"
    Public Const Dashboard_Landing_Page As String = "overview.aspx?"
    Public Const Property_Mgt_System_LandingPage As String = "Default.aspx?"
    Public Const Contracting_Landing_Page As String = "Default.aspx?"
    Public Const Logistic_Landing_Page As String = "Default.aspx?"
    Public Const Accounts_Landing_Page As String = "Default.aspx?"
    Public Const Tender_Landing_Page As String = "MenuForms/Home.aspx?"
    Public Const MIS_Landing_Page As String = "Home/index?"
    Public Const PlantMachinery_Landing_Page As String = "Home.aspx?"
    Public Const Logout_Landing_Page As String = "Login.aspx?"
    Public Const changePassword_Landing_Page As String = "changepassword.aspx?"
    Public Const SessionTimeoutPage_Landing_Page As String = "SessionTimeout.aspx?"
    ''' <summary>
    ''' ModuleIdentity below uses the same numbers but has no DefaultPage (100) or Tally (118).
    ''' Casting between the two enums by value therefore lines up except for those two.
    ''' </summary>
    Public Enum MODULE_LIST
        DefaultPage = 100
        AdminTool = 101
        Accounts = 102
        Engineering = 103
        Purchase = 104
        Site = 105
        Contracting = 106
        HR = 107
        Sales = 108
        Marketing = 109
        LandandLegal = 110
        Leasing = 111
        PropertyManagementSystem = 112
        TenderManagement = 113
        Workflow = 114
        Dashboard = 115
        DigitalMarketing = 116
        Logistic = 117
        Tally = 118
        MIS = 119
        PlantMachinery = 120
    End Enum

    Public Enum PROCESS_LIST
        RestimateCompletedTasks = 80
        BudgetBrowseEdit = 140
        EnggTaskAttachAdd = 171
        EnggTaskAttachDelete = 172
        EnggBudgetApprove = 175
        ''' <summary>
        ''' The five task-status processes sit 255 above their enmTaskStatus values, e.g. Started 4
        ''' gives 4 + 255 = 259, which is TaskStatus_Started.
        ''' </summary>
        TaskStatus_Tentative = 256  'Processes for Task status
        TaskStatus_Normal = 257
        TaskStatus_Confirmed = 258
        TaskStatus_Started = 259
        TaskStatus_Completed = 260
        TaskStatus_AllowBackDated = 20 'Allow Task Status back dated
        TaskStatus_AllowAnyStatusToChange = 43
        Project_Version_deletion = 327
    End Enum

    Public Enum PROCESS_MODE
        ORGANISATION_LEVEL = 2
        COMPANY_LEVEL = 13
        PROJECT_LEVEL = 14
    End Enum

    Public Enum ModuleIdentity
        Admin_Tool = 101
        Accounts = 102
        Engineering = 103
        Purchase = 104
        Site = 105
        Contracting = 106
        HR = 107
        Sales = 108
        Marketing = 109
        Land_and_Legal = 110
        Leasing = 111
        Property_Management_System = 112
        Tender_Management = 113
        Workflow = 114
        Dashboard = 115
        Digital_Marketing = 116
        Logistic = 117
        MIS = 119
        PlantMachinery = 120
    End Enum


    Public Enum Modes
        Master = 1
        Library = 2
    End Enum

    Public Enum MENU_TYPE
        PROJECT = 0
        ENGINEERING = 1
        PLANNING = 2
        TOOLS = 3
        LIBRARY = 4
        MASTER = 5
        REPORTS = 6
        QualityCheck = 7
    End Enum

    ''' <summary>
    ''' The members take implicit values from Group = 0 through Blank = 5, so inserting or
    ''' reordering a member renumbers every member after it.
    ''' </summary>
    Public Enum LibraryActionMode
        'Order of enumerations should not be changed
        Group
        Element
        NewGroup
        NewElement
        DefaultView
        Blank  'For Blank item selection
    End Enum

    Public Enum PageType
        ''' <summary>
        ''' Later members count up from here: Material_Library is 2 and TaskLibrary is 8. WBS is an
        ''' alias of WBSTask, so both are 7.
        ''' </summary>
        Material_Master = 1
        Material_Library
        Labour_Master
        Labour_Library
        Equipment_Master
        Equipment_Library
        WBSTask
        TaskLibrary
        WBS = WBSTask
    End Enum

    Public Enum SearchType
        DefaultValue = 0
        ProjectList = 1
        MaterialList = 2
        ContractorList = 3
        ContractorListInGrid = 4
        MaterialCategoryList = 5
        VehicleNoList = 6
        IssuingStoreList = 7
        RecevingStoreList = 8
        IssuingProjectList = 9
        RecevingProjectList = 10
        SupplierList = 11
        MaterialListCategoryWise = 12
        PurchaseOrderList = 13
        WorkOrderList = 14
        ChallanNOList = 15
        LabourCategoryList = 16
        LabourList = 17
        AllPurchaseOrderList = 18
        OpenWOExecutedBy = 19
        WONOList = 20
        AllLabourList = 21
        BillNo = 22
        PendingSupplierList = 23
        EquipmentList = 24
        TaskList = 25
        WBSTask = 26
        ''' <summary>
        ''' The three library aliases share values with MaterialList (2), LabourList (17) and
        ''' EquipmentList (24). A check on one name also matches the other, and ToString returns
        ''' only one of the names.
        ''' </summary>
        MaterialLibrary = MaterialList
        LabourLibrary = LabourList
        EquipmentLibrary = EquipmentList
    End Enum

    Public Enum enmReEstimateTypes
        [All] = 1
        Materials = 2
        Labours = 3
        Equipments = 4
        Task = 5
    End Enum

    Public Enum enmTaskStatus
        Tentative = 1
        Normal = 2
        Confirm = 3
        Started = 4
        Completed = 5
    End Enum

    Public Enum enmBuiltUpReports
        MaterialConsumptionBuiltUpAreawise = 1
        MaterialCostBreakup = 2
        TaskCostBreakup = 3
        LabourCostBreakup = 4
    End Enum

  

End Class

Public Module HigriseExtensions

    ''' <summary>
    ''' The amount text is parsed to Double and formatted with the "C" currency specifier of the
    ''' chosen culture, and then the first two characters of the result are dropped. Under hi-IN,
    ''' digits group as 3 then 2, so 1234567 formats with 12,34,567.00.
    ''' </summary>
    Public Function FormatAmount(ByVal amount As String) As String

        Dim inrCultureClone As Globalization.CultureInfo
        Dim indiatext As String
        Dim uktext As String
        Dim ukCultureClone As Globalization.CultureInfo

        Dim strValue As String
        Try


            'To Set currency
            HttpContext.Current.Session("Currency") = 0

            If HttpContext.Current.Session("Currency") = 0 Then

                'India Currency  
                inrCultureClone = New Globalization.CultureInfo("hi-IN")

                indiatext = String.Format(inrCultureClone, "{0:C}", Convert.ToDouble(amount))
                ' Substring(2) removes exactly two leading characters, whatever they are, from the
                ' formatted text.
                indiatext = indiatext.Substring(2)

                strValue = indiatext
            Else
                'UK Currency pound
                ukCultureClone = New Globalization.CultureInfo("en-GB")

                uktext = String.Format(ukCultureClone, "{0:C}", Convert.ToDouble(amount))
                uktext = uktext.Substring(2)

                strValue = uktext
            End If

            Return strValue
        Catch ex As Exception
            ' Any failure, such as non-numeric text or a call made with no HttpContext or session,
            ' returns the input unchanged instead of raising an error.
            Return amount
        End Try
    End Function

End Module
End Namespace
