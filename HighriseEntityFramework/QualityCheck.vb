''' <summary>
''' Carries a quality-check definition tied to a task: document id, name, description, type, parent
''' and library numbers, and the task's number and tree id, each a plain property over a private
''' field with no logic.
''' </summary>
Public Class QualityCheck
    ''' <summary>
    ''' DocumentId is a String, so ids with letters or leading zeros are kept unchanged.
    ''' </summary>
    Private _DocumentId As String
    Public Property DocumentId() As String
        Get
            Return _DocumentId
        End Get
        Set(ByVal value As String)
            _DocumentId = value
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

    Private _QCName As String
    Public Property QCName() As String
        Get
            Return _QCName
        End Get
        Set(ByVal value As String)
            _QCName = value
        End Set
    End Property

    Private _QCTypeId As Integer
    Public Property QCTypeId() As Integer
        Get
            Return _QCTypeId
        End Get
        Set(ByVal value As Integer)
            _QCTypeId = value
        End Set
    End Property

    ''' <summary>
    ''' QCParentNo and QCLibId are plain Integers that default to 0, and nothing checks that the
    ''' numbers they hold exist.
    ''' </summary>
    Private _QCParentNo As Integer
    Public Property QCParentNo() As Integer
        Get
            Return _QCParentNo
        End Get
        Set(ByVal value As Integer)
            _QCParentNo = value
        End Set
    End Property
    Private _QCLibId As Integer
    Public Property QCLibId() As Integer
        Get
            Return _QCLibId
        End Get
        Set(ByVal value As Integer)
            _QCLibId = value
        End Set
    End Property

    ''' <summary>
    ''' TaskNo is an Integer here but a Long in ProjectTask, so copying ProjectTask.TaskNo needs
    ''' CInt, which throws OverflowException above Integer.MaxValue.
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

    Private _TreeId As String
    Public Property TreeId() As String
        Get
            Return _TreeId
        End Get
        Set(ByVal value As String)
            _TreeId = value
        End Set
    End Property

End Class
