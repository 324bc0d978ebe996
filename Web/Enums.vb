''' <summary>
''' Enums the pages name. Values follow the literals the code uses in the same places
''' (Constants.SearchType, PROCESS_LIST, node types 4/31, SetLibraryMode modes).
''' </summary>
Public Enum SelectSearchType
    ''' <summary>
    ''' Values are not contiguous: 10, 14, 16, 22 and 23 have no member, so casting those integers
    ''' gives an unnamed value.
    ''' </summary>
    Projects = 1
    PackageNo = 2
    LibraryCodes = 3
    Status = 4
    MaterialList = 5
    BudgetLabourLib = 6
    BudgetBillLib = 7
    BudgetMatLib = 8
    SubBudgetLab = 9
    Supplier = 11
    SubBudgetMat = 12
    EquipmentCode = 13
    CategoryName = 15
    ResourceMasterLabID = 17
    LabCodesLib = 18
    Articles = 19
    Forms = 20
    WBS = 21
    ResourceMasterEquiID = 24
    Task = 25
    WbsTask = 26
End Enum

''' <summary>
''' TaskCategory's 31 equals TreeNodeValues.ParentNode and enumFolderTypes.Folder, so these compare
''' equal only after conversion to Integer.
''' </summary>
Public Enum SearchEntityType
    Material = 0
    Labor = 1
    Equipment = 2
    TaskCategory = 31
End Enum

''' <summary>
''' Task's 4 matches TreeNodeValues.ValueNeutralNode and enumFolderTypes.Library.
''' </summary>
Public Enum TaskType
    Task = 4
End Enum

Public Enum ReportType
    BudgetByVersion = 1
End Enum

Public Enum ProcessEnum
    ''' <summary>
    ''' The value comes from Constants, so changing Constants changes this member without any edit
    ''' here.
    ''' </summary>
    Budget = Constants.PROCESS_MODE.PROJECT_LEVEL
End Enum

Public Enum ProcessActionEnum
    BudgetSave = Constants.PROCESS_LIST.BudgetBrowseEdit
    BudgetApprove = Constants.PROCESS_LIST.EnggBudgetApprove
End Enum

Public Enum enmSearchPageType
    MaterialLibrary = 2
End Enum

Public Enum enumSearchType
    Material = Constants.SearchType.MaterialList
End Enum

Public Enum enmLibraryMode
    Edit = 0
    EditFromLibraryMainPage = 1
    ''' <summary>
    ''' Brackets are needed because New is a Visual Basic keyword.
    ''' </summary>
    [New] = 2
    Insert = 3
End Enum

Public Enum enmWebPageNames
    LABOURLIBRARY = Constants.PageType.Labour_Library
End Enum

''' <summary>
''' Mirrors Constants.enmTaskStatus member for member, so converting between the two keeps each
''' value.
''' </summary>
Public Enum TaskStatus
    Tentative = Constants.enmTaskStatus.Tentative
    Normal = Constants.enmTaskStatus.Normal
    Confirm = Constants.enmTaskStatus.Confirm
    Started = Constants.enmTaskStatus.Started
    Completed = Constants.enmTaskStatus.Completed
End Enum

Public Enum TreeNodeValues
    ValueNeutralNode = 4
    ParentNode = 31
End Enum

Public Enum enumFolderTypes
    Library = 4
    Folder = 31
End Enum

Partial Public Class UserControls_SearchPopup
    Public Enum enmSearchPugeType
        EngineeringPage = 1
    End Enum

    Public Enum enmSearchType
        ''' <summary>
        ''' Equals enumSearchBoxType.PurchaseControlLabour, since both take
        ''' Constants.SearchType.LabourList.
        ''' </summary>
        Labour = Constants.SearchType.LabourList
    End Enum

    Public Enum enumSearchBoxType
        PurchaseControlMaterial = Constants.SearchType.MaterialList
        PurchaseControlLabour = Constants.SearchType.LabourList
    End Enum
End Class

Public Class SearchPopup
    Public Enum Search_Type
        ''' <summary>
        ''' Shares Constants.SearchType.MaterialList with enumSearchType.Material and
        ''' PurchaseControlMaterial.
        ''' </summary>
        Material = Constants.SearchType.MaterialList
    End Enum
End Class
