Imports System.Reflection
Imports System.Web.UI

''' <summary>
''' The application class under the name the pages' Profile/ApplicationInstance properties use.
''' Global.asax gives the class the runtime builds from it its own name (ClassName), since that
''' class would otherwise be called ASP.global_asax too and inherit itself.
''' </summary>
Namespace ASP
    Public Class global_asax
        Inherits System.Web.HttpApplication

        ''' <summary>
        ''' Mono 6.8 ends a page's Response.End/Redirect with a thread abort that it does not reliably raise
        ''' again past the pages' Catch blocks (the abort is lost, or hits a later request). Pages run as Mono
        ''' runs code outside a handler, where Response.End completes the request without the abort.
        ''' </summary>
        ''' <summary>
        ''' Mono writes a page's __PREVIOUSPAGE field URL-encoded (Master%20Library) and compares it with the decoded
        ''' path, so a postback to a page under a folder with a space would count as a cross-page post (IsPostBack
        ''' False). The posted value is decoded before the page reads it.
        ''' </summary>
        Private Sub Application_BeginRequest(ByVal sender As Object, ByVal e As EventArgs) Handles Me.BeginRequest
            Dim strPrevious As String = Request.Form("__PREVIOUSPAGE")
            If strPrevious Is Nothing OrElse Not strPrevious.Contains("%") Then Exit Sub
            Dim objForm As Specialized.NameValueCollection = Request.Form
            objForm.GetType().GetMethod("Unprotect", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(objForm, Nothing)
            objForm("__PREVIOUSPAGE") = Uri.UnescapeDataString(strPrevious)
            objForm.GetType().GetMethod("Protect", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(objForm, Nothing)
        End Sub

        Private Sub Application_PreRequestHandlerExecute(ByVal sender As Object, ByVal e As EventArgs) Handles Me.PreRequestHandlerExecute
            Dim objPage As Page = TryCast(Context.Handler, Page)
            If objPage Is Nothing Then Exit Sub
            Dim objContext As HttpContext = Context
            AddHandler objPage.PreInit, Sub() GetType(HttpContext).GetMethod("EndTimeoutPossible", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(objContext, Nothing)
            AddHandler objPage.PreRenderComplete, Sub() EndedPageRendersNothing(objContext)
        End Sub

        ''' <summary>
        ''' A page whose request was ended (Response.End, Redirect) sends what it has written so far and not its markup,
        ''' as when the abort stops it.
        ''' </summary>
        Private Shared Sub EndedPageRendersNothing(ByVal objContext As HttpContext)
            If Not CBool(GetType(HttpApplication).GetField("stop_processing", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(objContext.ApplicationInstance)) Then Exit Sub
            objContext.Response.Flush()
            objContext.Response.SuppressContent = True
        End Sub
    End Class
End Namespace
