' Carries one planning item as a mutable object holding identity and text fields, progress, a
' nesting level, dependency text, numeric start and end values, a duration, and flags for
' milestones, write access, children, worklog-based progress and collapsed state. Each property
' passes straight through to its own private field, so nothing is validated, derived or kept
' consistent between fields, and callers own every value's meaning. No constructor is declared, so
' unset fields keep their type defaults: 0, False or Nothing.
Imports Microsoft.VisualBasic

Public Class PlanningData
    ''' <summary>
    ''' Each private field is read and written only through its matching property below.
    ''' </summary>
    Private m_Id As Integer
    Private m_Name As String
    Private m_Description As String
    Private m_Code As String
    ''' <summary>
    ''' Progress has no range check, so negative values or values past any expected maximum are
    ''' stored as given.
    ''' </summary>
    Private m_Progress As Integer
    Private m_Level As Integer
    Private m_Status As String
    ''' <summary>
    ''' Dependency text is stored as is; nothing parses it or checks that the items it names exist.
    ''' </summary>
    Private m_Depends As String
    ''' <summary>
    ''' Start and end are Decimal while duration is a separate Integer. Nothing recomputes duration
    ''' from them, so changing one of the three leaves the others stale until the caller updates
    ''' them.
    ''' </summary>
    Private m_Start As Decimal
    Private m_end As Decimal
    Private m_Duration As Integer
    Private m_StartIsMilestone As Boolean
    Private m_EndIsMilestone As Boolean
    Private m_CanWrite As Boolean
    Private m_HasChild As Boolean
    Private m_progressByWorklog As Boolean
    Private m_type As String
    Private m_typeId As String
    Private m_relevance As Integer
    Private m_collapsed As Boolean

    ''' <summary>
    ''' Property names are lowercase, unlike the fields, and anything that reflects over property
    ''' names sees them exactly as written here.
    ''' </summary>
    Public Property id() As Integer
        Get
            Return m_Id
        End Get
        Set(value As Integer)
            m_Id = value
        End Set
    End Property
    Public Property name() As String
        Get
            Return m_Name
        End Get
        Set(value As String)
            m_Name = value
        End Set
    End Property
    Public Property description() As String
        Get
            Return m_Description
        End Get
        Set(value As String)
            m_Description = value
        End Set
    End Property
    Public Property code() As String
        Get
            Return m_Code
        End Get
        Set(value As String)
            m_Code = value
        End Set
    End Property
    Public Property progress() As Integer
        Get
            Return m_Progress
        End Get
        Set(value As Integer)
            m_Progress = value
        End Set
    End Property
    Public Property level() As Integer
        Get
            Return m_Level
        End Get
        Set(value As Integer)
            m_Level = value
        End Set
    End Property
    Public Property status() As String
        Get
            Return m_Status
        End Get
        Set(value As String)
            m_Status = value
        End Set
    End Property
    Public Property depends() As String
        Get
            Return m_Depends
        End Get
        Set(value As String)
            m_Depends = value
        End Set
    End Property
    Public Property start() As Decimal
        Get
            Return m_Start
        End Get
        Set(value As Decimal)
            m_Start = value
        End Set
    End Property
    ''' <summary>
    ''' End is a reserved word in Visual Basic, so the brackets are required to declare a property
    ''' with this name.
    ''' </summary>
    Public Property [end]() As Decimal
        Get
            Return m_end
        End Get
        Set(value As Decimal)
            m_end = value
        End Set
    End Property
    Public Property duration() As Integer
        Get
            Return m_Duration
        End Get
        Set(value As Integer)
            m_Duration = value
        End Set
    End Property
    Public Property startIsMilestone() As Boolean
        Get
            Return m_StartIsMilestone
        End Get
        Set(value As Boolean)
            m_StartIsMilestone = value
        End Set
    End Property
    Public Property endIsMilestone() As Boolean
        Get
            Return m_EndIsMilestone
        End Get
        Set(value As Boolean)
            m_EndIsMilestone = value
        End Set
    End Property
    Public Property canWrite() As Boolean
        Get
            Return m_CanWrite
        End Get
        Set(value As Boolean)
            m_CanWrite = value
        End Set
    End Property
    ''' <summary>
    ''' Child, level and collapsed values are not tied together; setting one never changes the
    ''' others, so the caller keeps them in step.
    ''' </summary>
    Public Property hasChild() As Boolean
        Get
            Return m_HasChild
        End Get
        Set(value As Boolean)
            m_HasChild = value
        End Set
    End Property
    Public Property progressByWorklog() As Boolean
        Get
            Return m_progressByWorklog
        End Get
        Set(value As Boolean)
            m_progressByWorklog = value
        End Set
    End Property
    Public Property type() As String
        Get
            Return m_type
        End Get
        Set(value As String)
            m_type = value
        End Set
    End Property
    Public Property typeId() As String
        Get
            Return m_typeId
        End Get
        Set(value As String)
            m_typeId = value
        End Set
    End Property
    ''' <summary>
    ''' Relevance is an Integer with no range check.
    ''' </summary>
    Public Property relevance() As Integer
        Get
            Return m_relevance
        End Get
        Set(value As Integer)
            m_relevance = value
        End Set
    End Property
    Public Property collapsed() As Boolean
        Get
            Return m_collapsed
        End Get
        Set(value As Boolean)
            m_collapsed = value
        End Set
    End Property

End Class
