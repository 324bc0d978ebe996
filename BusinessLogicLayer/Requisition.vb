''' <summary>
''' Business Logic Class for Requisition
''' </summary>
Public Class Requisition

    ''' <summary>
    ''' Plain backing fields with no validation or defaults set by the class. Unset Integer and
    ''' Double fields read as zero, the Date as its minimum value, and the Strings as Nothing.
    ''' </summary>
    Private _RequisitionID As Integer
    Private _RequisitionDate As Date
    ''' <summary>
    ''' Quantity is a Double, so it can hold fractional amounts, unlike the Integer id fields.
    ''' </summary>
    Private _Quantity As Double
    Private _PONo As Integer
    Private _SupplierName As String
    Private _PODetailID As Integer
    Private _POStatus As String
    Private _RequisitionName As String
    Private _TaskNo As Integer
    Private _MaterialNo As Integer
    ''' <summary>
    ''' TreeID is kept as a String, while the other identifiers in this class are Integers.
    ''' </summary>
    Private _TreeID As String

    ''' <summary>
    ''' Every property returns and stores its field directly, with no checks or change
    ''' notifications. The object carries values set by callers and has no behaviour of its own.
    ''' </summary>
    Public Property RequisitionID() As Integer
        Get
            Return _RequisitionID
        End Get
        Set(ByVal value As Integer)
            _RequisitionID = value
        End Set
    End Property
    Public Property RequisitionDate() As Date
        Get
            Return _RequisitionDate
        End Get
        Set(ByVal value As Date)
            _RequisitionDate = value
        End Set
    End Property
    Public Property Quantity() As Double
        Get
            Return _Quantity
        End Get
        Set(ByVal value As Double)
            _Quantity = value
        End Set
    End Property
    Public Property PONo() As Integer
        Get
            Return _PONo
        End Get
        Set(ByVal value As Integer)
            _PONo = value
        End Set
    End Property
    Public Property SupplierName() As String
        Get
            Return _SupplierName
        End Get
        Set(ByVal value As String)
            _SupplierName = value
        End Set
    End Property
    Public Property PODetailID() As Integer
        Get
            Return _PODetailID
        End Get
        Set(ByVal value As Integer)
            _PODetailID = value
        End Set
    End Property
    Public Property POStatus() As String
        Get
            Return _POStatus
        End Get
        Set(ByVal value As String)
            _POStatus = value
        End Set
    End Property
    Public Property RequisitionName() As String
        Get
            Return _RequisitionName
        End Get
        Set(ByVal value As String)
            _RequisitionName = value
        End Set
    End Property
    Public Property TaskNo() As Integer
        Get
            Return _TaskNo
        End Get
        Set(ByVal value As Integer)
            _TaskNo = value
        End Set
    End Property
    Public Property MaterialNo() As Integer
        Get
            Return _MaterialNo
        End Get
        Set(ByVal value As Integer)
            _MaterialNo = value
        End Set
    End Property
    ''' <summary>
    ''' The setter accepts Nothing or an empty string as given.
    ''' </summary>
    Public Property TreeID() As String
        Get
            Return _TreeID
        End Get
        Set(ByVal value As String)
            _TreeID = value
        End Set
    End Property

End Class
