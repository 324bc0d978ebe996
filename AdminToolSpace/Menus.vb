' A plain menu-entry record holding availability, name, level, message and license, filled through
' the five-argument constructor or set one by one after the empty constructor.
Imports Microsoft.VisualBasic

Public Class Menus
    Public Sub New(availabl As Boolean, menuName As String, level As Integer, msg As String, license As String)
        available = availabl
        menu = menuName
        Me.level = level
        message = msg
        Me.license = license
    End Sub
    Public Sub New()

	End Sub
	Public Property available As Boolean
    Public Property menu As String
    Public Property level As Integer
    Public Property message As String
    Public Property license As String
End Class
