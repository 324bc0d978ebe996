' Stands in for AjaxControlToolkit.AutoCompleteExtender: keeps the service settings the pages set;
' the target text box stays a plain text box. CreateAutoCompleteItem builds the item JSON the
' toolkit's service methods return.
Imports System.Web.UI
Imports System.Web.Script.Serialization

Public Class AutoCompleteExtender
    Inherits ExtenderControlBase

    Public Property ServicePath() As String
        Get
            Return CStr(ViewState("ServicePath"))
        End Get
        Set(ByVal value As String)
            ViewState("ServicePath") = value
        End Set
    End Property

    Public Property ServiceMethod() As String
        Get
            Return CStr(ViewState("ServiceMethod"))
        End Get
        Set(ByVal value As String)
            ViewState("ServiceMethod") = value
        End Set
    End Property

    Public Property ContextKey() As String
        Get
            Return CStr(ViewState("ContextKey"))
        End Get
        Set(ByVal value As String)
            ViewState("ContextKey") = value
        End Set
    End Property

    Public Property MinimumPrefixLength() As Integer
        Get
            Return If(ViewState("MinimumPrefixLength") Is Nothing, 3, CInt(ViewState("MinimumPrefixLength")))
        End Get
        Set(ByVal value As Integer)
            ViewState("MinimumPrefixLength") = value
        End Set
    End Property

    ''' <summary>
    ''' Nothing is ever suggested here, so this client handler never runs; the toolkit calls it when
    ''' the user picks a suggestion.
    ''' </summary>
    Public Property OnClientItemSelected() As String
        Get
            Return CStr(ViewState("OnClientItemSelected"))
        End Get
        Set(ByVal value As String)
            ViewState("OnClientItemSelected") = value
        End Set
    End Property

    Public Shared Function CreateAutoCompleteItem(ByVal text As String, ByVal value As String) As String
        Return New JavaScriptSerializer().Serialize(New Pair(text, value))
    End Function

End Class
