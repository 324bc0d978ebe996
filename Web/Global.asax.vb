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
        ''' Mono writes a page's __PREVIOUSPAGE field URL-encoded (Master%20Library) and compares it with the decoded
        ''' path, so a postback to a page under a folder with a space would count as a cross-page post (IsPostBack
        ''' False). The posted value is decoded before the page reads it.
        ''' </summary>
        Private Sub Application_BeginRequest(ByVal sender As Object, ByVal e As EventArgs)
            Dim strPrevious As String = Request.Form("__PREVIOUSPAGE")
            If strPrevious Is Nothing OrElse Not strPrevious.Contains("%") Then Exit Sub
            Dim objForm As Specialized.NameValueCollection = Request.Form
            objForm.GetType().GetMethod("Unprotect", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(objForm, Nothing)
            objForm("__PREVIOUSPAGE") = Uri.UnescapeDataString(strPrevious)
            objForm.GetType().GetMethod("Protect", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(objForm, Nothing)
        End Sub

        ''' <summary>
        ''' Mono 6.8 ends a page's Response.End/Redirect with a thread abort that it does not reliably raise
        ''' again past the pages' Catch blocks (the abort is lost, or hits a later request). Pages run as Mono
        ''' runs code outside a handler, where Response.End completes the request without the abort; once every
        ''' control has loaded, and again before rendering, a redirected or ended request is ended outside those
        ''' blocks, so that it raises no postback event and renders nothing.
        ''' </summary>
        Private Sub Application_PreRequestHandlerExecute(ByVal sender As Object, ByVal e As EventArgs)
            Dim objPage As Page = TryCast(Context.Handler, Page)
            If objPage Is Nothing Then Exit Sub
            Dim objContext As HttpContext = Context
            AddHandler objPage.PreInit, Sub() GetType(HttpContext).GetMethod("EndTimeoutPossible", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(objContext, Nothing)
            AddHandler objPage.PreLoad, Sub()
                                            Dim objLast As New Control()
                                            AddHandler objLast.Load, Sub() EndRedirectedRequest(objContext)
                                            objPage.Controls.Add(objLast)
                                        End Sub
            AddHandler objPage.PreRenderComplete, Sub() EndRedirectedRequest(objContext)
        End Sub

        ''' <summary>
        ''' Ends a request that was redirected or ended (Response.End, Redirect) with the abort that stops the page,
        ''' so that the client gets the redirect and nothing more.
        ''' </summary>
        Private Shared Sub EndRedirectedRequest(ByVal objContext As HttpContext)
            If objContext.Response.RedirectLocation Is Nothing AndAlso Not CBool(GetType(HttpApplication).GetField("stop_processing", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(objContext.ApplicationInstance)) Then Exit Sub
            GetType(HttpContext).GetMethod("BeginTimeoutPossible", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(objContext, Nothing)
            objContext.Response.End()
        End Sub
    End Class
End Namespace
