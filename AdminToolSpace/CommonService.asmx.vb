' Exposes web methods that return JSON text built with JavaScriptSerializer: one turns the task
' rows from TaskBL into CompayModel objects, another calls ProjectBL with the session's role id.
' GetUnitImage, a plain public method rather than a web method, maps a numeric sale-status code to
' an image name. CompayModel and ProjectDetailsDto are nested property holders shaped for that
' serialization. ResourceFactory, declared beside the service, appends script URLs under the
' AdminTool module's virtual directory to a list the caller owns.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Web
Imports System.Collections.Generic
Imports System.Web.Script.Serialization
Imports System.Web.UI.WebControls
Imports HighriseTreeView
Imports BusinessLogicLayer
Imports System.Data
Imports HighriseEntityFramework

<System.Web.Services.WebService(Namespace:="http://tempuri.org/")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class CommonService
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Returns the task list as a JSON array, not a greeting, despite its name.
    ''' </summary>
    <WebMethod()> _
    Public Function HelloWorld() As String

        '************************System Task******************

        Dim taskid As Integer
        ' taskid is never assigned, so it keeps the Integer default of 0, and both arguments reach
        ' GetTaskListFromTaskTbl as 0.
        Dim Depth As Integer = 0

        Dim cList As List(Of ProjectTask)

        Dim objTaskBL As New TaskBL

        ' cList is enumerated right away, so the loop below needs GetTaskListFromTaskTbl to return
        ' a list rather than Nothing.
        cList = objTaskBL.GetTaskListFromTaskTbl(taskid, Depth)

        Dim finaldata As List(Of CompayModel) = New List(Of CompayModel)
        Dim intialData As List(Of CompayModel) = New List(Of CompayModel)
        ' Each ProjectTask becomes one CompayModel, keeping source order; TaskNo, tasknm,
        ' Task_Type, Parent, Tree_Id and Status land in Id, Name, Type, ParentId, TreeId and
        ' Status.
        For Each i As ProjectTask In cList
            Dim c As New CompayModel()
            Dim d As Integer = i.TaskNo
            c.Id = i.TaskNo
            c.Name = i.tasknm
            c.Type = i.Task_Type
            c.ParentId = i.Parent
            c.TreeId = i.Tree_Id
            c.Status = i.Status
            finaldata.Add(c)
        Next

        ' Copies every finaldata item field by field into intialData in the same order, so the
        ' serialized values match finaldata exactly.
        For Each itm In finaldata

            Dim newitm As New CompayModel()
            newitm.Id = itm.Id
            newitm.Name = itm.Name
            newitm.ParentId = itm.ParentId
            newitm.Type = itm.Type
            newitm.TreeId = itm.TreeId
            newitm.Status = itm.Status

            intialData.Add(newitm)
        Next

        ' JavaScriptSerializer writes each public property as a key, giving objects such as
        ' {"Id":..,"Name":..,"Type":..,"ParentId":..,"TreeId":..,"Status":..}; an empty task list
        ' serializes as [].
        Dim js As JavaScriptSerializer = New JavaScriptSerializer()
        Dim jsonString = js.Serialize(intialData.ToArray())
        Return jsonString
    End Function

    ''' <summary>
    ''' Select Case compares the string with integer literals, so the text is converted to a number
    ''' first: "7" gives AgrrDoneSaleLock and "13" gives Hold.
    ''' </summary>
    Public Function GetUnitImage(ByVal UnitSaleStatus As String) As String


        Dim imgUnitStatus As String = ""
        Select Case UnitSaleStatus
            Case 2
                imgUnitStatus = "TempBooked"
            Case 5
                imgUnitStatus = "TempTillDateBooked"

            Case 3
                imgUnitStatus = "AgrrNotDoneSaleNotLock"
            Case 8
                imgUnitStatus = "AgrrNotDoneSaleLock"
            Case 7
                imgUnitStatus = "AgrrDoneSaleLock"

            Case 6
                imgUnitStatus = "AgrrDoneSaleNotLock"

            Case 10
                imgUnitStatus = "Booking"
            Case 11
                imgUnitStatus = "BookingPSNotAttached"
            Case 12
                imgUnitStatus = "Freeze"
            Case 13
                imgUnitStatus = "Hold"
            ' Any numeric code not listed above, such as "1" or "4", gets the same image name as
            ' code 2.
            Case Else
                imgUnitStatus = "TempBooked"
        End Select

        Return imgUnitStatus
    End Function

    ''' <summary>
    ''' EnableSession is required because the body reads Session("RoleId").
    ''' </summary>
    <WebMethod(EnableSession:=True)> _
    Public Function BindDatatoDropdown() As String

        Dim _objProBL As New ProjectBL
        Dim dtProjects As New DataTable
        Dim Planlist1 As List(Of ProjectDetailsDto) = New List(Of ProjectDetailsDto)
        ' Passes an empty first argument, the GUID held by SessionManager and the role id from
        ' session, converted to String with CStr.
        dtProjects = _objProBL.GetProjectList("", SessionManager.GUID, CStr(Session("RoleId")))
        Dim js As JavaScriptSerializer = New JavaScriptSerializer()
        Dim jsonString = js.Serialize(Planlist1.ToArray())
        Return jsonString

    End Function


    ''' <summary>
    ''' Serialization target for HelloWorld; every field is a String, so Id and ParentId travel as
    ''' JSON strings whatever their source types.
    ''' </summary>
    Public Class CompayModel
        Private m_TaskNo As String
        Private m_tasknm As String
        Private m_Task_Type As String
        Private m_Parent As String
        Private m_TreeId As String
        Private m_Status As String

        Public Property Id As String
            Get
                Return m_TaskNo
            End Get
            Set(ByVal value As String)
                m_TaskNo = value
            End Set
        End Property

        Public Property Name As String
            Get
                Return m_tasknm
            End Get
            Set(ByVal value As String)
                m_tasknm = value
            End Set
        End Property

        Public Property Type As String
            Get
                Return m_Task_Type
            End Get
            Set(ByVal value As String)
                m_Task_Type = value
            End Set
        End Property

        Public Property ParentId As String
            Get
                Return m_Parent
            End Get
            Set(ByVal value As String)
                m_Parent = value
            End Set
        End Property

        Public Property TreeId As String
            Get
                Return m_TreeId
            End Get
            Set(ByVal value As String)
                m_TreeId = value
            End Set
        End Property

        Public Property Status As String
            Get
                Return m_Status
            End Get
            Set(ByVal value As String)
                m_Status = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Unlike CompayModel, ProjNo and ParentId are Integers here and would serialize as JSON
    ''' numbers.
    ''' </summary>
    Public Class ProjectDetailsDto
        Private m_ProjNo As Integer
        Private m_ProjNM As String
        Private m_Type As String
        Private m_ParentId As Integer
        Private m_ImageIcon As String
        Private m_Depth As String
        Private m_Index As String

        Public Property ProjNo() As Integer
            Get
                Return m_ProjNo
            End Get
            Set(ByVal value As Integer)
                m_ProjNo = value
            End Set
        End Property

        Public Property ProjNM() As String
            Get
                Return m_ProjNM
            End Get
            Set(ByVal value As String)
                m_ProjNM = value
            End Set
        End Property

        Public Property Type() As String
            Get
                Return m_Type
            End Get
            Set(ByVal value As String)
                m_Type = value
            End Set
        End Property

        Public Property ParentId() As Integer
            Get
                Return m_ParentId
            End Get
            Set(ByVal value As Integer)
                m_ParentId = value
            End Set
        End Property

        Public Property ImageIcon() As String
            Get
                Return m_ImageIcon
            End Get
            Set(ByVal value As String)
                m_ImageIcon = value
            End Set
        End Property

        Public Property Depth() As String
            Get
                Return m_Depth
            End Get
            Set(ByVal value As String)
                m_Depth = value
            End Set
        End Property

        Public Property Index() As String
            Get
                Return m_Index
            End Get
            Set(ByVal value As String)
                m_Index = value
            End Set
        End Property
    End Class

End Class
Public Class ResourceFactory

    ''' <summary>
    ''' Builds nothing of its own: the constructor's only effect is to append entries to
    ''' ResourceURLS, so the caller must pass a list that is not Nothing.
    ''' </summary>
    Public Sub New(ByVal ResourceURLS As List(Of ResourceURL))
        Dim obj As New AdminConfigServiceProxy.AdminConfigService
        obj.GetModuleVirtualDirectory(Constants.MODULE_LIST.AdminTool)
        ' The virtual directory is trimmed in every URL below, so surrounding spaces returned by
        ' the config service never reach the path.
        Dim VirtualDirectory = obj.GetModuleVirtualDirectory(Constants.MODULE_LIST.AdminTool)

        ' Each URL has the form base URL, "/", virtual directory, "/Resources/Scripts/...", and
        ' entries are appended in this order, so moment.js is listed before moment-with-locales.js
        ' and livestamp.js.
        ResourceURLS.Add(New ResourceURL("text/javascript", "", Services.GetBaseURL & "/" & VirtualDirectory.Trim & "/Resources/Scripts/Theme.js"))
        ResourceURLS.Add(New ResourceURL("text/javascript", "", Services.GetBaseURL & "/" & VirtualDirectory.Trim & "/Resources/Scripts/alertnotification.js"))
        ResourceURLS.Add(New ResourceURL("text/javascript", "", Services.GetBaseURL & "/" & VirtualDirectory.Trim & "/Resources/Scripts/Plugins/scrollbar/jquery.scrollbar.min.js"))
        ResourceURLS.Add(New ResourceURL("text/javascript", "", Services.GetBaseURL & "/" & VirtualDirectory.Trim & "/Resources/Scripts/moment.js"))
        ResourceURLS.Add(New ResourceURL("text/javascript", "", Services.GetBaseURL & "/" & VirtualDirectory.Trim & "/Resources/Scripts/moment-with-locales.js"))
        ResourceURLS.Add(New ResourceURL("text/javascript", "", Services.GetBaseURL & "/" & VirtualDirectory.Trim & "/Resources/Scripts/livestamp.js"))

    End Sub
End Class
