''' <summary>
''' Holds one code entry with its description, an integer type and mode, and a PrevCode string
''' stored beside Code as a separate value.
''' </summary>
Public Class HSNSACCode


    Private _Code As String
    Public Property Code() As String
        Get
            Return _Code
        End Get
        Set(ByVal value As String)
            _Code = value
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
    Private _Code_Type As Integer
    Public Property Code_Type() As Integer
        Get
            Return _Code_Type
        End Get
        Set(ByVal value As Integer)
            _Code_Type = value
        End Set
    End Property
    ''' <summary>
    ''' Mode is a bare Integer with no named values defined here, and a new instance reads 0.
    ''' </summary>
    Private _Mode As Integer
    Public Property Mode() As Integer
        Get
            Return _Mode
        End Get
        Set(ByVal value As Integer)
            _Mode = value
        End Set
    End Property

    ''' <summary>
    ''' PrevCode is independent of Code: assigning Code does not copy the old value into PrevCode,
    ''' so callers fill it themselves.
    ''' </summary>
    Private _PrevCode As String
    Public Property PrevCode() As String
        Get
            Return _PrevCode
        End Get
        Set(ByVal value As String)
            _PrevCode = value
        End Set
    End Property


End Class
