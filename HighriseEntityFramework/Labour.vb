''' <summary>
''' Carries one labour record as read-write properties: ids and type numbers, rates with their basic
''' and tax parts, three category numbers, a task number with its required quantity and unit, and a
''' parent number, with no logic between them.
''' </summary>
Public Class Labour

    ''' <summary>
    ''' Integer fields read 0 until set, so an unassigned LabourNo, LabourTypeNo or Parent looks the
    ''' same as a stored zero.
    ''' </summary>
    Private _LabourNo As Integer
    Public Property LabourNo() As Integer
        Get
            Return _LabourNo
        End Get
        Set(ByVal value As Integer)
            _LabourNo = value
        End Set
    End Property

    Private _LabourName As String
    Public Property LabourName() As String
        Get
            Return _LabourName
        End Get
        Set(ByVal value As String)
            _LabourName = value
        End Set
    End Property
    Private _LabourTypeNo As Integer
    Public Property LabourTypeNo() As Integer
        Get
            Return _LabourTypeNo
        End Get
        Set(ByVal value As Integer)
            _LabourTypeNo = value
        End Set
    End Property
    Private _LabourChildNo As Integer
    Public Property LabourChildNo() As Integer
        Get
            Return _LabourChildNo

        End Get
        Set(ByVal value As Integer)
            _LabourChildNo = value
        End Set
    End Property
    ''' <summary>
    ''' MinimumWorkQuantity and QuantityRequired are Double while the rates are Decimal. In Visual
    ''' Basic, Decimal times Double gives a Double, so storing such a product back into a Decimal
    ''' field needs an explicit conversion under Option Strict On.
    ''' </summary>
    Private _MinimumWorkQuantity As Double
    Public Property MinimumWorkQuantity() As Double
        Get
            Return _MinimumWorkQuantity
        End Get
        Set(ByVal value As Double)
            _MinimumWorkQuantity = value
        End Set
    End Property
    Private _TypeOfEmp As Integer
    Public Property TypeOfEmp() As Integer
        Get
            Return _TypeOfEmp
        End Get
        Set(ByVal value As Integer)
            _TypeOfEmp = value
        End Set
    End Property
    Private _LibraryNo As Integer
    Public Property LibraryNo() As Integer
        Get
            Return _LibraryNo
        End Get
        Set(ByVal value As Integer)
            _LibraryNo = value
        End Set
    End Property
    ''' <summary>
    ''' LabourRate, LabourRate_Basic and Tax_Amt are separate stored values. None is computed from
    ''' the others, so a caller that changes one sets the others itself.
    ''' </summary>
    Private _LabourRate As Decimal
    Public Property LabourRate() As Decimal
        Get
            Return _LabourRate
        End Get
        Set(ByVal value As Decimal)
            _LabourRate = value
        End Set
    End Property
    Private _UnitNo As Integer
    Public Property UnitNo() As Integer
        Get
            Return _UnitNo
        End Get
        Set(ByVal value As Integer)
            _UnitNo = value
        End Set
    End Property
    ''' <summary>
    ''' TreeID is a String and is Nothing until set. EquipmentLibrary has a property spelled TreeId.
    ''' </summary>
    Private _TreeID As String
    Public Property TreeID() As String
        Get
            Return _TreeID
        End Get
        Set(ByVal value As String)
            _TreeID = value
        End Set
    End Property
    Private _MasterNo As Integer
    Public Property MasterNo() As Integer
        Get
            Return _MasterNo
        End Get
        Set(ByVal value As Integer)
            _MasterNo = value
        End Set
    End Property
    ''' <summary>
    ''' LabourStatus and the three category numbers are plain Integers with no range checked here,
    ''' so any value, including a negative one, is accepted.
    ''' </summary>
    Private _LabourStatus As Integer
    Public Property LabourStatus() As Integer
        Get
            Return _LabourStatus
        End Get
        Set(ByVal value As Integer)
            _LabourStatus = value
        End Set
    End Property
    Private _LabourCategory1 As Integer
    Public Property LabourCategory1() As Integer
        Get
            Return _LabourCategory1
        End Get
        Set(ByVal value As Integer)
            _LabourCategory1 = value
        End Set
    End Property
    Private _LabourCategory2 As Integer
    Public Property LabourCategory2() As Integer
        Get
            Return _LabourCategory2
        End Get
        Set(ByVal value As Integer)
            _LabourCategory2 = value
        End Set
    End Property
    Private _LabourCategory3 As Integer
    Public Property LabourCategory3() As Integer
        Get
            Return _LabourCategory3
        End Get
        Set(ByVal value As Integer)
            _LabourCategory3 = value
        End Set
    End Property
    ''' <summary>
    ''' TaskNo only stores a number; no Task_Details object is referenced from this class.
    ''' </summary>
    Private _TaskNo As Integer
    Public Property TaskNo() As Integer
        Get
            Return _TaskNo
        End Get
        Set(ByVal value As Integer)
            _TaskNo = value
        End Set
    End Property
    Private _QuantityRequired As Double
    Public Property QuantityRequired() As Double
        Get
            Return _QuantityRequired
        End Get
        Set(ByVal value As Double)
            _QuantityRequired = value
        End Set
    End Property
    ''' <summary>
    ''' UnitName is not tied to UnitNo, so changing one leaves the other as it was.
    ''' </summary>
    Private _UnitName As String
    Public Property UnitName() As String
        Get
            Return _UnitName
        End Get
        Set(ByVal value As String)
            _UnitName = value
        End Set
    End Property
    Private _Parent As Integer
    Public Property Parent() As Integer
        Get
            Return _Parent
        End Get
        Set(ByVal value As Integer)
            _Parent = value
        End Set
    End Property
    Private _LabourRate_Basic As Decimal
    Public Property LabourRate_Basic() As Decimal
        Get
            Return _LabourRate_Basic
        End Get
        Set(ByVal value As Decimal)
            _LabourRate_Basic = value
        End Set
    End Property
    Private _Tax_Scheme_Id As Integer
    Public Property Tax_Scheme_Id() As Integer
        Get
            Return _Tax_Scheme_Id
        End Get
        Set(ByVal value As Integer)
            _Tax_Scheme_Id = value
        End Set
    End Property
    ''' <summary>
    ''' Tax_Amt is Decimal here but Double in EquipmentLibrary, so code copying between the two
    ''' types converts it.
    ''' </summary>
    Private _Tax_Amt As Decimal
    Public Property Tax_Amt() As Decimal
        Get
            Return _Tax_Amt
        End Get
        Set(ByVal value As Decimal)
            _Tax_Amt = value
        End Set
    End Property



End Class
