''' <summary>
''' The master page's notification slot (Notify1); the code gives it nothing to show.
''' </summary>
Public Class UserControls_Notify
    Inherits System.Web.UI.UserControl
End Class
