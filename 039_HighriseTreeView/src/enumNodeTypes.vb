''' <summary>
''' The numeric value, not the position, is written as the first field of Node.NodeValue, so
''' renumbering a member breaks values already built. Task is 4 although it is listed after
''' TaskGroup.
''' </summary>
Public Enum enumNodeTypes
    Project = 0
    Building = 1
    Wing = 2
    Unit = 3
    Parking = 5
    TemplateType = 6
    PaymentScheduleTemplate = 7
    OtherChargesTemplate = 8
    ExtraWorkTemplate = 9
    AgreementOtherCharges = 10
    TaskGroup = 31
    Task = 4
    Root = 999
    Dummy_Materials = 1001
    Dummy_Equipments = 1002
    Dummy_Labours = 1003
    Dummy_QualityChecks = 1004
    Dummy_Requisitions = 1005
    Dummy_WorkOrders = 1006
    Dummy_Dependencies = 1007
    LabourGroup = 41
    Labour = 40
    MaterialGroup = 51
    Material = 50
    EquipmentGroup = 61
    Equipment = 60
    QualityCheckGroup = 71
    QualityCheck = 70
    Requisition = 80
    WorkOrder = 90
    Dependency = 95
    TenderItemGroup = 101
    TenderItem = 102
    TenderItemTask = 103
    TenderEnquiryItemGroup = 201
    TenderEnquiryItem = 202
    CostCenterGroup = 501
    CostCenter = 502
    AccountGroup = 601
    Account = 602
End Enum

Public Enum enumCallingApplication
    HighriseSales = 0
    HighriseEngineering = 1
    HighriseTender = 2
    HighriseAccounts = 3
End Enum
