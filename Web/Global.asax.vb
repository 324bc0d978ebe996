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
