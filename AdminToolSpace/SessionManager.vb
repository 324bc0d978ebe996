' Wraps per-user ASP.NET session entries in shared typed properties, each bound to one fixed
' session key. Getters fall back to a default when the key is missing, and setters store the value
' as given. Each property reads HttpContext.Current.Session, so it works only during a request
' that has session state. Values last for that user's session and are not shared between users.
Imports System.Web

Public Class SessionManager

    ''' <summary>
    ''' The value is stored as an Integer but read back through ToString and converted again to
    ''' Integer. A missing key gives -1, and text in that key that is not a number makes the
    ''' conversion throw.
    ''' </summary>
    Public Shared Property GUID() As Integer
        Get
            If Not HttpContext.Current.Session("GUID") Is Nothing Then
                Return HttpContext.Current.Session("GUID").ToString
            End If

            Return -1
        End Get
        Set(ByVal value As Integer)
            HttpContext.Current.Session("GUID") = value
        End Set
    End Property

    ''' <summary>
    ''' A missing key yields String.Empty, never Nothing, so callers can use string members without
    ''' a null check.
    ''' </summary>
    Public Shared Property EventList() As String
        Get
            If Not HttpContext.Current.Session("EventList") Is Nothing Then
                Return HttpContext.Current.Session("EventList").ToString
            End If

            Return String.Empty
        End Get
        Set(ByVal value As String)
            HttpContext.Current.Session("EventList") = value
        End Set
    End Property

    Public Shared Property BuildVersion() As String
        Get
            If HttpContext.Current.Session("BuildVersion") IsNot Nothing Then
                Return HttpContext.Current.Session("BuildVersion").ToString
            End If

            Return String.Empty
        End Get
        Set(ByVal value As String)
            HttpContext.Current.Session("BuildVersion") = value
        End Set
    End Property

    Public Shared Property AD_LicenseKey() As String
        Get
            If HttpContext.Current.Session("AD_LicenseKey") IsNot Nothing Then
                Return HttpContext.Current.Session("AD_LicenseKey").ToString
            End If

            Return String.Empty
        End Get
        Set(ByVal value As String)
            HttpContext.Current.Session("AD_LicenseKey") = value
        End Set
    End Property

    ''' <summary>
    ''' The default is "0" rather than empty, so a caller that parses the value numerically gets 0
    ''' when it was never set.
    ''' </summary>
    Public Shared Property AD_Modules() As String
        Get
            If HttpContext.Current.Session("AD_Modules") IsNot Nothing Then
                Return HttpContext.Current.Session("AD_Modules").ToString
            End If

            Return "0"
        End Get
        Set(ByVal value As String)
            HttpContext.Current.Session("AD_Modules") = value
        End Set
    End Property

    ''' <summary>
    ''' The stored object is returned without ToString and converted implicitly to String. A missing
    ''' key gives a fixed date string rather than an empty one.
    ''' </summary>
    Public Shared Property AD_Valid_Till() As String
        Get
            If HttpContext.Current.Session("AD_Valid_Till") IsNot Nothing Then
                Return HttpContext.Current.Session("AD_Valid_Till")
            End If

            Return "01/01/1990"
        End Get
        Set(ByVal value As String)
            HttpContext.Current.Session("AD_Valid_Till") = value
        End Set
    End Property

    ''' <summary>
    ''' The stored object is converted implicitly to String, so a stored non-string value is turned
    ''' into text on the way out.
    ''' </summary>
    Public Shared Property AD_status() As String
        Get
            If HttpContext.Current.Session("AD_status") IsNot Nothing Then
                Return HttpContext.Current.Session("AD_status")
            End If

            Return String.Empty
        End Get
        Set(ByVal value As String)
            HttpContext.Current.Session("AD_status") = value
        End Set
    End Property

    Public Shared Property AD_Message() As String
        Get
            If HttpContext.Current.Session("AD_Message") IsNot Nothing Then
                Return HttpContext.Current.Session("AD_Message").ToString
            End If

            Return String.Empty
        End Get
        Set(ByVal value As String)
            HttpContext.Current.Session("AD_Message") = value
        End Set
    End Property

    ''' <summary>
    ''' This follows the same pattern as AD_Valid_Till: an implicit String conversion, with the same
    ''' fixed date string when the key is missing.
    ''' </summary>
    Public Shared Property AD_Updated_On() As String
        Get
            If HttpContext.Current.Session("AD_Updated_On") IsNot Nothing Then
                Return HttpContext.Current.Session("AD_Updated_On")
            End If

            Return "01/01/1990"
        End Get
        Set(ByVal value As String)
            HttpContext.Current.Session("AD_Updated_On") = value
        End Set
    End Property

    Public Shared Property AD_LicenseType() As String
        Get
            If HttpContext.Current.Session("AD_LicenseType") IsNot Nothing Then
                Return HttpContext.Current.Session("AD_LicenseType").ToString
            End If

            Return String.Empty
        End Get
        Set(ByVal value As String)
            HttpContext.Current.Session("AD_LicenseType") = value
        End Set
    End Property

    ''' <summary>
    ''' This is kept as text with a "0" default, so callers must parse it before comparing counts.
    ''' </summary>
    Public Shared Property AD_ConcurrencyCount() As String
        Get
            If HttpContext.Current.Session("AD_ConcurrencyCount") IsNot Nothing Then
                Return HttpContext.Current.Session("AD_ConcurrencyCount").ToString
            End If

            Return "0"
        End Get
        Set(ByVal value As String)
            HttpContext.Current.Session("AD_ConcurrencyCount") = value
        End Set
    End Property

    ''' <summary>
    ''' The stored object is converted implicitly to Boolean. True/False values or the strings
    ''' "True"/"False" convert, while other text throws. A missing key yields False.
    ''' </summary>
    Public Shared Property AD_Warning() As Boolean
        Get
            If HttpContext.Current.Session("AD_Warning") IsNot Nothing Then
                Return HttpContext.Current.Session("AD_Warning")
            End If

            Return False
        End Get
        Set(ByVal value As Boolean)
            HttpContext.Current.Session("AD_Warning") = value
        End Set
    End Property

    ''' <summary>
    ''' This is empty when never set, so a String.IsNullOrEmpty test distinguishes a session with no
    ''' user.
    ''' </summary>
    Public Shared Property UserId() As String
        Get
            If Not HttpContext.Current.Session("UserId") Is Nothing Then
                Return HttpContext.Current.Session("UserId").ToString
            End If

            Return String.Empty
        End Get
        Set(ByVal value As String)
            HttpContext.Current.Session("UserId") = value
        End Set
    End Property

    Public Shared Property RoleId() As String
        Get
            If Not HttpContext.Current.Session("RoleId") Is Nothing Then
                Return HttpContext.Current.Session("RoleId").ToString
            End If

            Return String.Empty
        End Get
        Set(ByVal value As String)
            HttpContext.Current.Session("RoleId") = value
        End Set
    End Property

    ''' <summary>
    ''' This entry uses the key "LicenseKey", which is separate from "AD_LicenseKey", so setting one
    ''' does not change the other.
    ''' </summary>
    Public Shared Property LicenseKey() As String
        Get
            If Not HttpContext.Current.Session("LicenseKey") Is Nothing Then
                Return HttpContext.Current.Session("LicenseKey").ToString
            End If

            Return String.Empty
        End Get
        Set(ByVal value As String)
            HttpContext.Current.Session("LicenseKey") = value
        End Set
    End Property

End Class
