''' <summary>
''' The application class under the name the pages' Profile/ApplicationInstance properties use.
''' Global.asax gives the class the runtime builds from it its own name (ClassName), since that
''' class would otherwise be called ASP.global_asax too and inherit itself.
''' </summary>
Namespace ASP
    Public Class global_asax
        Inherits System.Web.HttpApplication
    End Class
End Namespace
