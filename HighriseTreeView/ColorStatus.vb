' Loads status entries, each with a numeric ID, a name and a color, from an XML document into
' read-only ColorStatus objects and keeps the resulting list in a shared field. GetStatusColorList
' must run before StatusColorList is read, because the shared list is Nothing until then. Each
' later call replaces it with a fresh list.
Imports System.Drawing
Imports System.Xml

<Serializable()> _
Public Class ColorStatus
#Region "Fields"
    Private intStatusID As Integer
    Private strStatusName As String
    Private clrStatusColor As Color

    ''' <summary>
    ''' Shared across all instances, and overwritten rather than merged on every load.
    ''' </summary>
    Private Shared docStatusColorList As List(Of ColorStatus)
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Leaves ID 0, name Nothing and color Color.Empty.
    ''' </summary>
    Sub New()
    End Sub

    Sub New(ByVal intStatusID As Integer, ByVal strStatusName As String, ByVal clrStatus As Color)
        Me.intStatusID = intStatusID
        Me.strStatusName = strStatusName
        Me.clrStatusColor = clrStatus
    End Sub 'New

#End Region

#Region "Public methods"
    Public Shared Function GetStatusColorList(ByVal xmldocStatusColor As XmlDocument) As List(Of ColorStatus)
        docStatusColorList = New List(Of ColorStatus)
        ' Every direct child of the root element must carry all three attributes. A missing one throws
        ' NullReferenceException, and a non-numeric ColorStatusID makes CInt throw.
        For Each xmlnodeChild As XmlNode In xmldocStatusColor.DocumentElement.ChildNodes
            Dim strStatusID As String = xmlnodeChild.Attributes("ColorStatusID").Value
            Dim strStatusName As String = xmlnodeChild.Attributes("ColorStatusName").Value
            Dim strStatusColor As String = xmlnodeChild.Attributes("ColorStatus").Value
            ' Color.FromName does not throw on an unknown name; it yields a color that is not a
            ' known color and has zero ARGB values.
            Dim clrStatus As Color = Color.FromName(strStatusColor)
            Dim objColorStatus As New ColorStatus(CInt(strStatusID), strStatusName, clrStatus)
            docStatusColorList.Add(objColorStatus)
        Next
        Return docStatusColorList
    End Function

#End Region

#Region "Public properties"
    Public ReadOnly Property StatusID() As Integer
        Get
            Return intStatusID
        End Get
    End Property
    Public ReadOnly Property StatusName() As String
        Get
            Return strStatusName
        End Get
    End Property
    Public ReadOnly Property StatusColor() As Color
        Get
            Return clrStatusColor
        End Get
    End Property
    ''' <summary>
    ''' Returns the same list instance the latest GetStatusColorList call returned, so a change made
    ''' through either reference is seen by both.
    ''' </summary>
    Public Shared ReadOnly Property StatusColorList() As List(Of ColorStatus)
        Get
            Return docStatusColorList
        End Get
    End Property

#End Region

End Class
