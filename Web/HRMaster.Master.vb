' Sends the user from the shared master-page navigation to other modules: each image button's
' click handler reads a target URL from an appSettings key and redirects the browser there. Most
' handlers append "=" and the session username, so their configured value should end with a
' query-string key. The Contracting, Accounts and HR handlers redirect to the configured value
' unchanged.
#Region "Namespaces"
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.IO
Imports System.Drawing
Imports System.Web
Imports System.Web.SessionState
Imports System.Web.Profile
Imports System.Web.Security
Imports System.Web.Caching
Imports System.Xml.Serialization
Imports System.Configuration
Imports System.Data.SqlClient
Imports System.Web.Services
#End Region

Partial Public Class HRMaster
    Inherits System.Web.UI.MasterPage

#Region "Redirection"
    Protected Sub imgbtnEngineering_Click(ByVal sender As Object, ByVal e As Web.UI.ImageClickEventArgs) Handles imgbtnEngineering.Click
        ' The setting is joined with "=" and the session username, so a setting ending in "?user"
        ' with username "u1" yields "?user=u1". A missing username leaves the URL ending in "=",
        ' and a missing setting gives a URL that starts with "=".
        Dim path As String = ConfigurationManager.AppSettings("Engineering") + "=" & Me.Session("username") & ""
        ' Response.Redirect ends the current response after sending the redirect, so nothing later
        ' on the page runs.
        Response.Redirect(path)
    End Sub
    Protected Sub imgbtnSite_Click(ByVal sender As Object, ByVal e As Web.UI.ImageClickEventArgs) Handles imgbtnSite.Click
        Dim path As String = ConfigurationManager.AppSettings("SiteModule") + "=" & Me.Session("username") & ""
        Response.Redirect(path)
    End Sub
    Protected Sub imgbtnDashBoard_Click(ByVal sender As Object, ByVal e As Web.UI.ImageClickEventArgs) Handles imgbtnDashBoard.Click
        Dim path As String = ConfigurationManager.AppSettings("Dashboard") + "=" & Me.Session("username") & ""
        Response.Redirect(path)
    End Sub

    Protected Sub imgbtnSales_Click(ByVal sender As Object, ByVal e As Web.UI.ImageClickEventArgs) Handles imgbtnSales.Click
        Dim path As String = ConfigurationManager.AppSettings("Sales") + "=" & Me.Session("username") & ""
        Response.Redirect(path)
    End Sub

    Protected Sub imgbtnMarketing_Click(ByVal sender As Object, ByVal e As Web.UI.ImageClickEventArgs) Handles imgbtnMarketing.Click
        Dim path As String = ConfigurationManager.AppSettings("Marketing") + "=" & Me.Session("username") & ""
        Response.Redirect(path)
    End Sub


    Protected Sub imgbtnContracting_Click(ByVal sender As Object, ByVal e As Web.UI.ImageClickEventArgs) Handles imgbtnContracting.Click
        ' No username is appended here, so the target gets only the configured URL.
        Dim path As String = ConfigurationManager.AppSettings("Contracting")
        Response.Redirect(path)
    End Sub
    Protected Sub imgbtnAccounts_Click(ByVal sender As Object, ByVal e As Web.UI.ImageClickEventArgs) Handles imgbtnAccounts.Click
        Dim path As String = ConfigurationManager.AppSettings("Accounts")
        Response.Redirect(path)

    End Sub
    Protected Sub imgbtnHR_Click(ByVal sender As Object, ByVal e As Web.UI.ImageClickEventArgs) Handles imgbtnHR.Click
        Dim path As String = ConfigurationManager.AppSettings("HR")
        Response.Redirect(path)
    End Sub

    Protected Sub imgbtnPurchase_Click(ByVal sender As Object, ByVal e As Web.UI.ImageClickEventArgs) Handles imgbtnPurchase.Click
        ' Built the same way as the Engineering URL, but from the Purchase setting.
        Dim path As String = ConfigurationManager.AppSettings("Purchase") + "=" & Me.Session("username") & ""
        Response.Redirect(path)
    End Sub


#End Region


End Class
