''' <summary>
''' Carries one equipment record as plain read-write properties: identifiers, cost figures, tax
''' fields, and a required quantity with its unit name, with no validation or computed values
''' between them.
''' </summary>
Public Class EquipmentLibrary

    ''' <summary>
    ''' Integer backing fields such as this one read 0 until set, so a new instance cannot tell an
    ''' unassigned id from a stored zero.
    ''' </summary>
    Private _EquipNo As Integer
    Public Property EquipNo() As Integer
        Get
            Return _EquipNo
        End Get
        Set(ByVal value As Integer)
            _EquipNo = value
        End Set
    End Property
    Private _EquipName As String
    Public Property EquipName() As String
        Get
            Return _EquipName
        End Get
        Set(ByVal value As String)
            _EquipName = value
        End Set
    End Property
    Private _EquipTypeNo As Integer
    Public Property EquipTypeNo() As Integer
        Get
            Return _EquipTypeNo
        End Get
        Set(ByVal value As Integer)
            _EquipTypeNo = value
        End Set
    End Property
    Private _LibChildNo As Integer
    Public Property LibChildNo() As Integer
        Get
            Return _LibChildNo
        End Get
        Set(ByVal value As Integer)
            _LibChildNo = value
        End Set
    End Property
    ''' <summary>
    ''' MinimumQty is an Integer while QuantityRequired is a Double. Comparing them widens the
    ''' Integer, and a fractional minimum cannot be stored here.
    ''' </summary>
    Private _MinimumQty As Integer
    Public Property MinimumQty() As Integer
        Get
            Return _MinimumQty
        End Get
        Set(ByVal value As Integer)
            _MinimumQty = value
        End Set
    End Property
    Private _LibNo As Integer
    Public Property LibNo() As Integer
        Get
            Return _LibNo
        End Get
        Set(ByVal value As Integer)
            _LibNo = value
        End Set
    End Property
    ''' <summary>
    ''' Cost fields are Double, so sums of them use binary floating point and can show small
    ''' rounding remainders. Labour keeps its rates as Decimal, so convert explicitly when combining
    ''' the two.
    ''' </summary>
    Private _EquipCost As Double
    Public Property EquipCost() As Double
        Get
            Return _EquipCost
        End Get
        Set(ByVal value As Double)
            _EquipCost = value
        End Set
    End Property
    Private _RunCost As Double
    Public Property RunCost() As Double
        Get
            Return _RunCost
        End Get
        Set(ByVal value As Double)
            _RunCost = value
        End Set
    End Property
    ''' <summary>
    ''' Hired_Cost, HiredCost_Basic and Tax_Amt are stored independently and none is derived from
    ''' the others, so a caller that changes one sets the related ones itself.
    ''' </summary>
    Private _Hired_Cost As Double
    Public Property Hired_Cost() As Double
        Get
            Return _Hired_Cost
        End Get
        Set(ByVal value As Double)
            _Hired_Cost = value
        End Set
    End Property
    Private _Unit_No As Integer
    Public Property Unit_No() As Integer
        Get
            Return _Unit_No
        End Get
        Set(ByVal value As Integer)
            _Unit_No = value
        End Set
    End Property
    ''' <summary>
    ''' TreeId is a String, unlike the Integer ids, and is Nothing until set.
    ''' </summary>
    Private _TreeId As String
    Public Property TreeId() As String
        Get
            Return _TreeId
        End Get
        Set(ByVal value As String)
            _TreeId = value
        End Set
    End Property
    Private _HiredCost_Basic As Double
    Public Property HiredCost_Basic() As Double
        Get
            Return _HiredCost_Basic
        End Get
        Set(ByVal value As Double)
            _HiredCost_Basic = value
        End Set
    End Property
    ''' <summary>
    ''' Tax_Scheme_Id only stores a number; no lookup or tax calculation happens in this class.
    ''' </summary>
    Private _Tax_Scheme_Id As Integer
    Public Property Tax_Scheme_Id() As Integer
        Get
            Return _Tax_Scheme_Id
        End Get
        Set(ByVal value As Integer)
            _Tax_Scheme_Id = value
        End Set
    End Property
    Private _Tax_Amt As Double
    Public Property Tax_Amt() As Double
        Get
            Return _Tax_Amt
        End Get
        Set(ByVal value As Double)
            _Tax_Amt = value
        End Set
    End Property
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
    ''' UnitName is not tied to Unit_No, so setting one leaves the other as it was.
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
End Class
