''' <summary>
''' Holds the filter and paging values for a browse of budget transactions, and the rows that come
''' back as BrowseDataDetails items in lstBudgetTransaction. Each property only stores and returns
''' its backing field, with no checks and no links between values. The list stays Nothing until
''' something assigns it.
''' </summary>
Public Class BudgetTransaction

    ''' <summary>
    ''' Public field with no initializer. Read it only after a list has been assigned, or test it
    ''' for Nothing first.
    ''' </summary>
    Public lstBudgetTransaction As List(Of BrowseDataDetails)
    Private _ProjectNo As Integer
    Public Property ProjectNo() As Integer
        Get
            Return _ProjectNo
        End Get
        Set(ByVal value As Integer)
            _ProjectNo = value
        End Set
    End Property

    Private _TreeNo As String
    Public Property TreeNo() As String
        Get
            Return _TreeNo
        End Get
        Set(ByVal value As String)
            _TreeNo = value
        End Set
    End Property
    Private _TransactionType As String
    Public Property TransactionType() As String
        Get
            Return _TransactionType
        End Get
        Set(ByVal value As String)
            _TransactionType = value
        End Set
    End Property
    Private _ConsumptionType As String
    Public Property ConsumptionType() As String
        Get
            Return _ConsumptionType
        End Get
        Set(ByVal value As String)
            _ConsumptionType = value
        End Set
    End Property
    Private _Status As String
    Public Property Status() As String
        Get
            Return _Status
        End Get
        Set(ByVal value As String)
            _Status = value
        End Set
    End Property
    ''' <summary>
    ''' An unset DateTime field holds DateTime.MinValue, so a FromDate or ToDate that was never
    ''' assigned looks the same as a bound deliberately set to that minimum.
    ''' </summary>
    Private _FromDate As DateTime
    Public Property FromDate() As DateTime
        Get
            Return _FromDate
        End Get
        Set(ByVal value As DateTime)
            _FromDate = value
        End Set
    End Property
    Private _ToDate As DateTime
    Public Property ToDate() As DateTime
        Get
            Return _ToDate
        End Get
        Set(ByVal value As DateTime)
            _ToDate = value
        End Set
    End Property
    Private _PageIndex As Integer
    Public Property PageIndex() As Integer
        Get
            Return _PageIndex
        End Get
        Set(ByVal value As Integer)
            _PageIndex = value
        End Set
    End Property
    ''' <summary>
    ''' PageSize is a String while PageIndex is an Integer. Convert PageSize before any arithmetic
    ''' such as PageIndex times PageSize, and expect Nothing when it is unset.
    ''' </summary>
    Private _PageSize As String
    Public Property PageSize() As String
        Get
            Return _PageSize
        End Get
        Set(ByVal value As String)
            _PageSize = value
        End Set
    End Property
End Class
''' <summary>
''' Each row carries only transid, a String that is Nothing until set.
''' </summary>
Public Class BrowseDataDetails

    Private _transid As String
    Public Property transid() As String
        Get
            Return _transid
        End Get
        Set(ByVal value As String)
            _transid = value
        End Set
    End Property

End Class
