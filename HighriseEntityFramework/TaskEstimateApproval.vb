''' <summary>
''' Gathers the inputs of one task-estimate approval: tasks, project, user, file name, token and
''' transaction ids, host name, lock status and approval id. Each is a plain property over a private
''' field with no logic.
''' </summary>
Public Class TaskEstimateApproval


    ''' <summary>
    ''' TaskNos is one String rather than a collection, so any list of task numbers it carries must
    ''' be encoded and decoded by callers.
    ''' </summary>
    Private _TaskNos As String
    Public Property TaskNos() As String
        Get
            Return _TaskNos
        End Get
        Set(ByVal value As String)
            _TaskNos = value
        End Set
    End Property

    Private _ProjNo As Integer
    Public Property ProjNo() As Integer
        Get
            Return _ProjNo
        End Get
        Set(ByVal value As Integer)
            _ProjNo = value
        End Set
    End Property

    Private _UserId As Integer
    Public Property UserId() As Integer
        Get
            Return _UserId
        End Get
        Set(ByVal value As Integer)
            _UserId = value
        End Set
    End Property

    Private _FileName As String
    Public Property FileName() As String
        Get
            Return _FileName
        End Get
        Set(ByVal value As String)
            _FileName = value
        End Set
    End Property


    ''' <summary>
    ''' Tokenid and TransactionId are plain Integers that default to 0; nothing here generates or
    ''' checks them.
    ''' </summary>
    Private _Tokenid As Integer
    Public Property Tokenid() As Integer
        Get
            Return _Tokenid
        End Get
        Set(ByVal value As Integer)
            _Tokenid = value
        End Set
    End Property

    Private _TransactionId As Integer
    Public Property TransactionId() As Integer
        Get
            Return _TransactionId
        End Get
        Set(ByVal value As Integer)
            _TransactionId = value
        End Set
    End Property

    Private _HostName As String
    Public Property HostName() As String
        Get
            Return _HostName
        End Get
        Set(ByVal value As String)
            _HostName = value
        End Set
    End Property

    ''' <summary>
    ''' EstimateLockStatus is an Integer code with no enum, so any value is accepted.
    ''' </summary>
    Private _EstimateLockStatus As Integer
    Public Property EstimateLockStatus() As Integer
        Get
            Return _EstimateLockStatus
        End Get
        Set(ByVal value As Integer)
            _EstimateLockStatus = value
        End Set
    End Property

    Private _EstimateAppId As Integer
    Public Property EstimateAppId() As Integer
        Get
            Return _EstimateAppId
        End Get
        Set(ByVal value As Integer)
            _EstimateAppId = value
        End Set
    End Property

End Class
