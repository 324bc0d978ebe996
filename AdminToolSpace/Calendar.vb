' Plain serializable data classes: a calendar holds a list of weekdays, and each weekday holds a
' list of from-to working times, all stored as strings.
Imports System.Globalization

Namespace Global
<Serializable()>
Public Class Calendar
    Public Property UID As String
    Public Property Name As String
    ''' <summary>
    ''' Flag kept as a string, not a Boolean; nothing here parses it.
    ''' </summary>
    Public Property IsBaseCalendar As String
    Public Property BaseCalendarUID As String
    Public Property WeekDays As List(Of WeekDay)

End Class
<Serializable()>
Public Class WeekDay
    Public Property DayType As String
    Public Property DayWorking As String
    Public Property WorkingTimes As List(Of WorkingTime)
End Class
<Serializable()>
Public Class WorkingTime
    Public Property FromTime As String
    Public Property ToTime As String
End Class
End Namespace
