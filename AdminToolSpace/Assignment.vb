' Holds one assignment record as a flat set of text properties, with no behavior of its own. Every
' field, including costs, work amounts, flags and dates, is kept as a String exactly as assigned.
' Nothing is parsed, validated or defaulted here, so callers must convert values themselves.
Imports Microsoft.VisualBasic

''' <summary>
''' Serializable covers the hidden backing field of each auto-implemented property, so renaming a
''' property renames its stored field, and data serialized earlier will no longer map onto it.
''' </summary>
<Serializable()> _
Public Class Assignment
    ''' <summary>
    ''' These identifiers are independent strings; nothing here checks uniqueness or links them to
    ''' other records.
    ''' </summary>
    Public Property UID As String
    Public Property TaskUID As String
    Public Property ResourceUID As String
    ''' <summary>
    ''' Numeric values such as this one stay text, so an empty string, Nothing or a non-number are
    ''' all accepted, and they must be parsed before any arithmetic.
    ''' </summary>
    Public Property PercentWorkComplete As String
    Public Property ActualCost As String
    Public Property ActualOvertimeCost As String
    Public Property ActualOvertimeWork As String
    Public Property ActualStart As String
    Public Property ActualWork As String
    Public Property ACWP As String
    Public Property Confirmed As String
    Public Property Cost As String
    Public Property CostRateTable As String
    Public Property CostVariance As String
    Public Property CV As String
    Public Property Delay As String
    Public Property Finish As String
    Public Property FinishVariance As String
    Public Property WorkVariance As String
    Public Property HasFixedRateUnits As String
    Public Property FixedMaterial As String
    Public Property LevelingDelay As String
    Public Property LevelingDelayFormat As String
    Public Property LinkedFields As String
    Public Property Milestone As String
    Public Property Overallocated As String
    Public Property OvertimeCost As String
    Public Property OvertimeWork As String
    Public Property RegularWork As String
    Public Property RemainingCost As String
    Public Property RemainingOvertimeCost As String
    Public Property RemainingOvertimeWork As String
    Public Property RemainingWork As String
    Public Property ResponsePending As String
    Public Property Start As String
    Public Property Stop1 As String
    Public Property Resume1 As String
    Public Property StartVariance As String
    Public Property Units As String
    Public Property UpdateNeeded As String
    Public Property VAC As String
    Public Property Work As String
    Public Property WorkContour As String
    Public Property BCWS As String
    Public Property BCWP As String
    Public Property BookingType As String
    Public Property ActualWorkProtected As String
    Public Property ActualOvertimeWorkProtected As String
    ''' <summary>
    ''' The date is text too, so its format is whatever the setter supplied.
    ''' </summary>
    Public Property CreationDate As String
End Class
