''' <summary>
''' Holds one quality-check record as plain mutable properties. Each property reads and writes its
''' own private field with no validation, conversion or change notification. The fields fall into
''' groups that the class itself does not connect: identity and type keys, descriptive text, a
''' reference pair, a check stage and an approve stage (each with remark, status, date, user and
''' host), and commercial values such as party, order number and debit amount. Nothing is computed
''' or shared between instances, so sets may happen in any order, and the object is only as
''' consistent as the code that fills it. Unset members keep the .NET defaults: 0 for numbers,
''' Nothing for strings and Date.MinValue for dates.
''' </summary>
Public Class ManualQualityCheck
    Private _QC_Id As Integer
    Public Property QC_Id() As Integer
        Get
            Return _QC_Id
        End Get
        Set(ByVal value As Integer)
            _QC_Id = value
        End Set
    End Property


    ''' <summary>
    ''' QCT_Id and QC_Type_Id are separate Integer fields, and setting one never updates the other,
    ''' so callers that need both must assign both.
    ''' </summary>
    Private _QCT_Id As Integer
    Public Property QCT_Id() As Integer
        Get
            Return _QCT_Id
        End Get
        Set(ByVal value As Integer)
            _QCT_Id = value
        End Set
    End Property
    ''' <summary>
    ''' Date is a value type, so an unassigned QC_Date reads back as Date.MinValue rather than
    ''' Nothing; code that tests for a missing date must compare against that value.
    ''' </summary>
    Private _QC_Date As Date
    Public Property QC_Date() As Date
        Get
            Return _QC_Date
        End Get
        Set(ByVal value As Date)
            _QC_Date = value
        End Set
    End Property
    Private _QC_Name As String
    Public Property QC_Name() As String
        Get
            Return _QC_Name
        End Get
        Set(ByVal value As String)
            _QC_Name = value
        End Set
    End Property
    Private _QC_Desc As String
    Public Property QC_Desc() As String
        Get
            Return _QC_Desc
        End Get
        Set(ByVal value As String)
            _QC_Desc = value
        End Set
    End Property
    ''' <summary>
    ''' Trigger_Type stores a raw Integer with no enum behind it, so any value is accepted,
    ''' including 0 from an object that never set it.
    ''' </summary>
    Private _Trigger_Type As Integer
    Public Property Trigger_Type() As Integer
        Get
            Return _Trigger_Type
        End Get
        Set(ByVal value As Integer)
            _Trigger_Type = value
        End Set
    End Property
    Private _Project_Id As Integer
    Public Property Project_Id() As Integer
        Get
            Return _Project_Id
        End Get
        Set(ByVal value As Integer)
            _Project_Id = value
        End Set
    End Property

    ''' <summary>
    ''' QC_Type_No, QC_Type_RefNo and QC_Type_Id are three independent integers; the class keeps no
    ''' relation between them.
    ''' </summary>
    Private _QC_Type_No As Integer
    Public Property QC_Type_No() As Integer
        Get
            Return _QC_Type_No
        End Get
        Set(ByVal value As Integer)
            _QC_Type_No = value
        End Set
    End Property

    Private _QC_Type_RefNo As Integer
    Public Property QC_Type_RefNo() As Integer
        Get
            Return _QC_Type_RefNo
        End Get
        Set(ByVal value As Integer)
            _QC_Type_RefNo = value
        End Set
    End Property

    Private _QC_Type_Id As Integer
    Public Property QC_Type_Id() As Integer
        Get
            Return _QC_Type_Id
        End Get
        Set(ByVal value As Integer)
            _QC_Type_Id = value
        End Set
    End Property

    ''' <summary>
    ''' Ref_Type and Ref_Id are a pair, and both default to 0, so a record that never had them set
    ''' looks the same as one deliberately set to zero.
    ''' </summary>
    Private _Ref_Type As Integer
    Public Property Ref_Type() As Integer
        Get
            Return _Ref_Type
        End Get
        Set(ByVal value As Integer)
            _Ref_Type = value
        End Set
    End Property

    Private _Ref_Id As Integer
    Public Property Ref_Id() As Integer
        Get
            Return _Ref_Id
        End Get
        Set(ByVal value As Integer)
            _Ref_Id = value
        End Set
    End Property

    Private _Description As String
    Public Property Description() As String
        Get
            Return _Description
        End Get
        Set(ByVal value As String)
            _Description = value
        End Set
    End Property

    Private _Observation As String
    Public Property Observation() As String
        Get
            Return _Observation
        End Get
        Set(ByVal value As String)
            _Observation = value
        End Set
    End Property

    ''' <summary>
    ''' The check-stage assignee is an Integer, while the approve-stage AssignTo_AppUCatId is a
    ''' String, so comparing the two assignees needs an explicit conversion.
    ''' </summary>
    Private _AssignTo_CheckUCatId As Integer
    Public Property AssignTo_CheckUCatId() As Integer
        Get
            Return _AssignTo_CheckUCatId
        End Get
        Set(ByVal value As Integer)
            _AssignTo_CheckUCatId = value
        End Set
    End Property

    Private _Check_Remark As String
    Public Property Check_Remark() As String
        Get
            Return _Check_Remark
        End Get
        Set(ByVal value As String)
            _Check_Remark = value
        End Set
    End Property

    ''' <summary>
    ''' Check_QC_Status_Id and Check_Status_Date are set separately; the class does not stamp the
    ''' date when the status changes, so callers must set both.
    ''' </summary>
    Private _Check_QC_Status_Id As Integer
    Public Property Check_QC_Status_Id() As Integer
        Get
            Return _Check_QC_Status_Id
        End Get
        Set(ByVal value As Integer)
            _Check_QC_Status_Id = value
        End Set
    End Property

    Private _Check_Status_Date As Date
    Public Property Check_Status_Date() As Date
        Get
            Return _Check_Status_Date
        End Get
        Set(ByVal value As Date)
            _Check_Status_Date = value
        End Set
    End Property

    Private _Check_User_Name As String
    Public Property Check_User_Name() As String
        Get
            Return _Check_User_Name
        End Get
        Set(ByVal value As String)
            _Check_User_Name = value
        End Set
    End Property
    ''' <summary>
    ''' Check_User_Name and Check_Host_Name are free text with no length or emptiness check, and
    ''' Nothing is kept as Nothing.
    ''' </summary>
    Private _Check_Host_Name As String
    Public Property Check_Host_Name() As String
        Get
            Return _Check_Host_Name
        End Get
        Set(ByVal value As String)
            _Check_Host_Name = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as a String, so an empty string and Nothing are each kept exactly as given and are
    ''' not treated as equal by the class.
    ''' </summary>
    Private _AssignTo_AppUCatId As String
    Public Property AssignTo_AppUCatId() As String
        Get
            Return _AssignTo_AppUCatId
        End Get
        Set(ByVal value As String)
            _AssignTo_AppUCatId = value
        End Set
    End Property

    Private _Approve_Remark As String
    Public Property Approve_Remark() As String
        Get
            Return _Approve_Remark
        End Get
        Set(ByVal value As String)
            _Approve_Remark = value
        End Set
    End Property

    ''' <summary>
    ''' The approve stage mirrors the check stage: status, date, user and host each have their own
    ''' field, and setting one never updates another.
    ''' </summary>
    Private _Approve_QC_Status_Id As Integer
    Public Property Approve_QC_Status_Id() As Integer
        Get
            Return _Approve_QC_Status_Id
        End Get
        Set(ByVal value As Integer)
            _Approve_QC_Status_Id = value
        End Set
    End Property

    Private _Approve_Status_Date As Date
    Public Property Approve_Status_Date() As Date
        Get
            Return _Approve_Status_Date
        End Get
        Set(ByVal value As Date)
            _Approve_Status_Date = value
        End Set
    End Property
    Private _Approve_User_Name As String
    Public Property Approve_User_Name() As String
        Get
            Return _Approve_User_Name
        End Get
        Set(ByVal value As String)
            _Approve_User_Name = value
        End Set
    End Property
    Private _Approve_Host_Name As String
    Public Property Approve_Host_Name() As String
        Get
            Return _Approve_Host_Name
        End Get
        Set(ByVal value As String)
            _Approve_Host_Name = value
        End Set
    End Property

    Private _Party_Id As Integer
    Public Property Party_Id() As Integer
        Get
            Return _Party_Id
        End Get
        Set(ByVal value As Integer)
            _Party_Id = value
        End Set
    End Property

    Private _PO_WO_No As Integer
    Public Property PO_WO_No() As Integer
        Get
            Return _PO_WO_No
        End Get
        Set(ByVal value As Integer)
            _PO_WO_No = value
        End Set
    End Property

    ''' <summary>
    ''' Decimal keeps the amount in base 10, so a value such as 0.1 is stored exactly; it defaults
    ''' to 0D and may be negative.
    ''' </summary>
    Private _Debit_Amount As Decimal
    Public Property Debit_Amount() As Decimal
        Get
            Return _Debit_Amount
        End Get
        Set(ByVal value As Decimal)
            _Debit_Amount = value
        End Set
    End Property

    ''' <summary>
    ''' Due_Date and Expiry_Date are Integer, not Date, so they default to 0 and any date meaning
    ''' they carry depends on the code that reads and writes them.
    ''' </summary>
    Private _Due_Date As Integer
    Public Property Due_Date() As Integer
        Get
            Return _Due_Date
        End Get
        Set(ByVal value As Integer)
            _Due_Date = value
        End Set
    End Property
    Private _Expiry_Date As Integer
    Public Property Expiry_Date() As Integer
        Get
            Return _Expiry_Date
        End Get
        Set(ByVal value As Integer)
            _Expiry_Date = value
        End Set
    End Property


    ''' <summary>
    ''' Status is a bare Integer with no range check or enum.
    ''' </summary>
    Private _Status As Integer
    Public Property Status() As Integer
        Get
            Return _Status
        End Get
        Set(ByVal value As Integer)
            _Status = value
        End Set
    End Property

    ''' <summary>
    ''' QCItem_Id and SpotItem_Id link to other records by number only; no object reference is held,
    ''' so nothing here loads or checks the linked item.
    ''' </summary>
    Private _QCItem_Id As Integer
    Public Property QCItem_Id() As Integer
        Get
            Return _QCItem_Id
        End Get
        Set(ByVal value As Integer)
            _QCItem_Id = value
        End Set
    End Property

    Private _SpotItem_Id As Integer
    Public Property SpotItem_Id() As Integer
        Get
            Return _SpotItem_Id
        End Get
        Set(ByVal value As Integer)
            _SpotItem_Id = value
        End Set
    End Property

End Class
