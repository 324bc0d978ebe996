Option Strict On
Option Explicit On

Partial Public Class ContractionMaster

    Protected WithEvents lblUser As Global.System.Web.UI.WebControls.Label

    Protected WithEvents lnkChangePwd As Global.System.Web.UI.WebControls.LinkButton

    Protected WithEvents LoginStatus1 As Global.System.Web.UI.WebControls.LoginStatus

    Protected WithEvents lnkAbout As Global.System.Web.UI.WebControls.LinkButton

    Protected WithEvents lbllblErrorMessge As Global.System.Web.UI.WebControls.Label

    Protected WithEvents ContentPlaceHolder1 As Global.System.Web.UI.WebControls.ContentPlaceHolder

    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

End Class
