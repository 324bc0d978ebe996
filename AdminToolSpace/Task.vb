' Holds one task record as flat text fields that XmlSerializer maps to and from a Task element,
' along with predecessor links, an extended attribute, nested planning data and four permission
' flags. Every scalar field is a String, so dates, durations, costs and flags pass through as the
' raw text of their elements, with no parsing or validation here.
Imports System
Imports System.Web.Script.Serialization
Imports System.Xml.Serialization

''' <summary>
''' The root name applies only when a Task is the document root; as a child of another serialized
''' type, the enclosing property decides its element name.
''' </summary>
<XmlRoot("Task")>
Public Class Task
    ''' <summary>
    ''' Each property without an attribute maps to a child element named exactly after it, and a
    ''' String left Nothing is omitted on write.
    ''' </summary>
    Public Property UID As String

    Public Property ID As String

    Public Property Name As String

    Public Property Type As String

    Public Property IsNull As String

    Public Property CreateDate As String

    Public Property WBS As String

    Public Property OutlineNumber As String

    Public Property OutlineLevel As String

    Public Property Priority As String

    Public Property Start As String

    Public Property Finish As String

    Public Property Duration As String

    Public Property DurationFormat As String

    Public Property Work As String

    ''' <summary>
    ''' Stop1 and Resume1 map to elements literally named Stop1 and Resume1, so renaming either
    ''' property changes the XML contract.
    ''' </summary>
    Public Property Stop1 As String

    Public Property Resume1 As String

    Public Property ResumeValid As String

    Public Property EffortDriven As String

    Public Property Recurring As String

    Public Property OverAllocated As String

    Public Property Estimated As String

    Public Property Milestone As String

    Public Property Summary As String

    Public Property Critical As String

    Public Property IsSubproject As String

    Public Property IsSubprojectReadOnly As String

    Public Property ExternalTask As String

    Public Property EarlyStart As String

    Public Property EarlyFinish As String

    Public Property LateStart As String

    Public Property LateFinish As String

    Public Property StartVariance As String

    Public Property FinishVariance As String

    Public Property WorkVariance As String

    Public Property FreeSlack As String

    Public Property TotalSlack As String

    Public Property FixedCost As String

    Public Property FixedCostAccrual As String

    Public Property PercentComplete As String

    Public Property PercentWorkComplete As String

    Public Property Cost As String

    Public Property OvertimeCost As String

    Public Property OvertimeWork As String

    Public Property ActualStart As String

    Public Property ActualDuration As String

    Public Property ActualCost As String

    Public Property ActualOvertimeCost As String

    Public Property ActualWork As String

    Public Property ActualOvertimeWork As String

    Public Property RegularWork As String

    Public Property RemainingDuration As String

    Public Property RemainingCost As String

    Public Property RemainingWork As String

    Public Property RemainingOvertimeCost As String

    Public Property RemainingOvertimeWork As String

    Public Property ACWP As String

    Public Property CV As String

    Public Property ConstraintType As String

    Public Property CalendarUID As String

    Public Property LevelAssignments As String

    Public Property LevelingCanSplit As String

    Public Property LevelingDelay As String

    Public Property LevelingDelayFormat As String

    Public Property IgnoreResourceCalendar As String

    Public Property HideBar As String

    Public Property Rollup As String

    Public Property BCWS As String

    Public Property BCWP As String

    Public Property PhysicalPercentComplete As String

    Public Property EarnedValueMethod As String

    Public Property ActualWorkProtected As String

    Public Property ActualOvertimeWorkProtected As String

    ''' <summary>
    ''' XmlElement flattens the list, so each link is a sibling PredecessorLink element directly
    ''' inside Task, with no wrapper; three links give three siblings.
    ''' </summary>
    <XmlElement("PredecessorLink")>
    Public Property PredecessorLink As List(Of PredecessorLink)

    ''' <summary>
    ''' Mapped as a single nested object, unlike the links above, so it holds one ExtendedAttribute
    ''' element's content.
    ''' </summary>
    Public Property ExtendedAttribute As ExtendedAttribute

    ''' <summary>
    ''' Without an attribute, this list serializes as a tasks wrapper holding one PlanningData
    ''' element per item.
    ''' </summary>
    Public Property tasks As List(Of PlanningData)

    ''' <summary>
    ''' The four flags start True through their initializers, so a Task read from XML lacking these
    ''' elements grants write, delete, parent write and add.
    ''' </summary>
    Public Property canWrite As Boolean = True

    Public Property canDelete As Boolean = True

    Public Property canWriteOnParent As Boolean = True

    Public Property canAdd As Boolean = True
End Class
