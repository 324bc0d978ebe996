' Stands in for AjaxControlToolkit.CalendarExtender: the target text box is left as a plain text box
' in which the date is typed in Format.
Public Class CalendarExtender
    Inherits ExtenderControlBase

    Public Property Format() As String
        Get
            Return CStr(ViewState("Format"))
        End Get
        Set(ByVal value As String)
            ViewState("Format") = value
        End Set
    End Property

    Public Property PopupButtonID() As String
        Get
            Return CStr(ViewState("PopupButtonID"))
        End Get
        Set(ByVal value As String)
            ViewState("PopupButtonID") = value
        End Set
    End Property

End Class
