' Maps a project XML document to and from plain objects through XmlSerializer. MSP is the root
' type, and its List properties hold the repeated child records, such as extended attributes and
' predecessor links. Every scalar is kept as a String, so dates, flags and numbers arrive as raw
' element text, and callers must parse and validate them. An element missing from the input leaves
' its property Nothing.
Imports System.Xml.Serialization

''' <summary>
''' The document's root element must be named Project in this namespace. A document that uses
''' another namespace, or none, does not match this root.
''' </summary>
<XmlRoot("Project", [Namespace]:="http://schemas.microsoft.com/project")>
Public Class MSP

    ''' <summary>
    ''' Each public property maps to a child element of the same name, so renaming a property
    ''' changes which element it reads and writes.
    ''' </summary>
    Public Property Name As String
    Public Property Title As String
    Public Property Author As String
    Public Property CreationDate As String
    Public Property LastSaved As String
    Public Property ScheduleFromStart As String
    Public Property StartDate As String
    Public Property FinishDate As String
    Public Property FYStartDate As String
    Public Property CriticalSlackLimit As String
    Public Property CurrencyDigits As String
    Public Property CurrencySymbol As String
    Public Property CurrencySymbolPosition As String
    Public Property CalendarUID As String
    Public Property DefaultStartTime As String
    Public Property DefaultFinishTime As String
    Public Property MinutesPerDay As String
    Public Property MinutesPerWeek As String
    Public Property DaysPerMonth As String
    Public Property DefaultTaskType As String
    Public Property DefaultFixedCostAccrual As String
    Public Property DefaultStandardRate As String
    Public Property DefaultOvertimeRate As String
    Public Property DurationFormat As String
    Public Property WorkFormat As String
    Public Property EditableActualCosts As String
    Public Property HonorConstraints As String
    Public Property InsertedProjectsLikeSummary As String
    Public Property MultipleCriticalPaths As String
    Public Property NewTasksEffortDriven As String
    Public Property NewTasksEstimated As String
    Public Property SplitsInProgressTasks As String
    Public Property SpreadActualCost As String
    Public Property SpreadPercentComplete As String
    Public Property TaskUpdatesResource As String
    Public Property FiscalYearStart As String
    Public Property WeekStartDay As String
    Public Property MoveCompletedEndsBack As String
    Public Property MoveRemainingStartsBack As String
    Public Property MoveRemainingStartsForward As String
    Public Property MoveCompletedEndsForward As String
    Public Property BaselineForEarnedValue As String
    Public Property AutoAddNewResourcesAndTasks As String
    Public Property CurrentDate As String
    Public Property MicrosoftProjectServerURL As String
    Public Property Autolink As String
    Public Property NewTaskStartDate As String
    Public Property DefaultTaskEVMethod As String
    Public Property ProjectExternallyEdited As String
    Public Property ExtendedCreationDate As String
    Public Property ActualsInSync As String
    Public Property RemoveFileProperties As String
    Public Property AdminProject As String
    Public Property OutlineCodes As String
    Public Property WBSMasks As String
    ''' <summary>
    ''' XmlSerializer writes a List property as a wrapper element named after the property, with one
    ''' inner element per item named after the item type. Here that gives PredecessorLink elements
    ''' nested inside a PredecessorLink element.
    ''' </summary>
    Public Property PredecessorLink As List(Of PredecessorLink)
    Public Property ExtendedAttributes As List(Of ExtendedAttribute)
    Public Property Calendars As List(Of Calendar)
    Public Property Tasks As List(Of Task)
End Class

''' <summary>
''' XmlSerializer does not need this attribute; it is used by the other .NET serialization
''' mechanisms.
''' </summary>
<Serializable()>
Public Class ExtendedAttribute
    Public Property FieldID As String
    Public Property FieldName As String
    Public Property UID As String
    Public Property Value As String
End Class

<Serializable()>
Public Class PredecessorLink
    ''' <summary>
    ''' Holds the linked task's UID as text, and nothing here checks that it matches an existing
    ''' task.
    ''' </summary>
    Public Property PredecessorUID As String
    Public Property Type As String
    Public Property CrossProject As String
    Public Property LinkLag As String
    Public Property LagFormat As String

End Class
