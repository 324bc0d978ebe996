Imports Microsoft.VisualBasic

''' <summary>
''' Carries a resource link's type, rel and href as strings; the setters store values unchanged.
''' </summary>
Public Class ResourceURL

#Region "Class Properties"

    Private _ResourceHref As String
    Private _ResourceRel As String
    Private _ResourceType As String

    Public Property ResourceHref() As String
        Get
            Return _ResourceHref
        End Get
        Set(ByVal value As String)
            _ResourceHref = value
        End Set
    End Property

    Public Property ResourceRel() As String
        Get
            Return _ResourceRel
        End Get
        Set(ByVal value As String)
            _ResourceRel = value
        End Set
    End Property

    Public Property ResourceType() As String
        Get
            Return _ResourceType
        End Get
        Set(ByVal value As String)
            _ResourceType = value
        End Set
    End Property

#End Region

    'Constructor
    Public Sub New(ByVal _ResourceType As String, ByVal _ResourceRel As String, ByVal _ResourceHref As String)
        ' The parameters share the private fields' names and hide them here, so the Me.Property
        ' assignments are what store the values. The argument order is type, rel, href.
        Me.ResourceHref = _ResourceHref
        Me.ResourceRel = _ResourceRel
        Me.ResourceType = _ResourceType
    End Sub
End Class
