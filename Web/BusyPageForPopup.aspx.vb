' Renders a popup busy page showing any error message held in session and the current time
' truncated to the minute.
Imports System.Web.UI
Imports System.Web
Partial Public Class BusyPageForPopup
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected Sub BusyPage_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        lbllblErrorMessge.Text = ""
        If Not System.Web.HttpContext.Current.Session("ErrorMessage") Is Nothing Then
            lbllblErrorMessge.Text =   System.Web.HttpContext.Current.Session("ErrorMessage")        
        End If
        ' Seconds and milliseconds are literal zeros in the format, so 14:37:52 displays as
        ' 14:37:00.000.
        lblLogTime.Text = Date.Now().ToString("yyyy-MM-dd HH:mm:00.000")
    End Sub
End Class
