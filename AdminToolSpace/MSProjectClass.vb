' Two plain data holders marked serializable, so the runtime's serializers can persist or copy
' their instances. They have no behavior or validation, and nothing links them beyond a shared UID
' property name. Every property is a String, so numbers, flags, dates and durations are kept as
' text, and any parsing is left to the code that reads them.
Imports Microsoft.VisualBasic

''' <summary>
''' Each property is an auto-implemented String that starts as Nothing, so an unset field stays
''' Nothing rather than becoming an empty or zero value.
''' </summary>
<System.Serializable()> Public Class Resource
    Public Property UID As String
    Public Property ID As String
    Public Property Type As String
    Public Property IsNull As String
    Public Property WorkGroup As String
    Public Property MaxUnits As String
    Public Property PeakUnits As String
    Public Property OverAllocated As String
    Public Property CanLevel As String
    Public Property AccrueAt As String
    Public Property Work As String
    Public Property RegularWork As String
    Public Property OvertimeWork As String
    Public Property ActualWork As String
    Public Property RemainingWork As String
    Public Property ActualOvertimeWork As String
    Public Property RemainingOvertimeWork As String
    Public Property PercentWorkComplete As String
    Public Property StandardRate As String
    Public Property StandardRateFormat As String
    Public Property Cost As String
    Public Property OvertimeRate As String
    Public Property OvertimeRateFormat As String
    Public Property OvertimeCost As String
    Public Property CostPerUse As String
    Public Property ActualCost As String
    Public Property ActualOvertimeCost As String
    Public Property RemainingCost As String
    Public Property RemainingOvertimeCost As String
    Public Property WorkVariance As String
    Public Property CostVariance As String
    Public Property SV As String
    Public Property CV As String
    Public Property ACWP As String
    Public Property CalendarUID As String
    Public Property BCWS As String
    Public Property BCWP As String
    Public Property IsGeneric As String
    Public Property IsInactive As String
    Public Property IsEnterprise As String
    Public Property BookingType As String
    Public Property ActualWorkProtected As String
    Public Property ActualOvertimeWorkProtected As String
    ''' <summary>
    ''' Because CreationDate is text, sorting or comparing it compares strings, not dates.
    ''' </summary>
    Public Property CreationDate As String

End Class

''' <summary>
''' One instance holds one entry: a Value in a Unit over a Start-to-Finish span, and nothing checks
''' that Start precedes Finish or that Value is numeric.
''' </summary>
<System.Serializable()> Public Class TimephasedData
    Public Property Type As String
    Public Property UID As String
    Public Property Start As String
    Public Property Finish As String
    Public Property Unit As String
    Public Property Value As String
End Class
