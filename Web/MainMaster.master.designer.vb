Partial Public Class MainMaster

    '''<summary>
    '''lnkOrgCode control.
    '''</summary>
    Protected WithEvents lnkOrgCode As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''aBuildVersion control.
    '''</summary>
    Protected WithEvents aBuildVersion As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''imglogo control.
    '''</summary>
    Protected WithEvents imglogo As Global.System.Web.UI.HtmlControls.HtmlImage

    '''<summary>
    '''secTopLink control.
    '''</summary>
    Protected WithEvents secTopLink As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''ModulePanel control.
    '''</summary>
    Protected WithEvents ModulePanel As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''Notify1 control.
    '''</summary>
    Protected WithEvents Notify1 As Global.UserControls_Notify

    '''<summary>
    '''lblUser control.
    '''</summary>
    Protected WithEvents lblUser As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lnkClearCache control.
    '''</summary>
    Protected WithEvents lnkClearCache As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''lnkChangePwd control.
    '''</summary>
    Protected WithEvents lnkChangePwd As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''LoginStatus1 control.
    '''</summary>
    Protected WithEvents LoginStatus1 As Global.System.Web.UI.WebControls.LoginStatus

    '''<summary>
    '''mnuProject control.
    '''</summary>
    Protected WithEvents mnuProject As Global.System.Web.UI.WebControls.Menu

    '''<summary>
    '''pnlProject control.
    '''</summary>
    Protected WithEvents pnlProject As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''mnuEngineering control.
    '''</summary>
    Protected WithEvents mnuEngineering As Global.System.Web.UI.WebControls.Menu

    '''<summary>
    '''pnlEngineering control.
    '''</summary>
    Protected WithEvents pnlEngineering As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''mnuPlanning control.
    '''</summary>
    Protected WithEvents mnuPlanning As Global.System.Web.UI.WebControls.Menu

    '''<summary>
    '''pnlPlanning control.
    '''</summary>
    Protected WithEvents pnlPlanning As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''mnuTools control.
    '''</summary>
    Protected WithEvents mnuTools As Global.System.Web.UI.WebControls.Menu

    '''<summary>
    '''pnlTools control.
    '''</summary>
    Protected WithEvents pnlTools As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''mnuLibrary control.
    '''</summary>
    Protected WithEvents mnuLibrary As Global.System.Web.UI.WebControls.Menu

    '''<summary>
    '''pnlLibrary control.
    '''</summary>
    Protected WithEvents pnlLibrary As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''mnuMaster control.
    '''</summary>
    Protected WithEvents mnuMaster As Global.System.Web.UI.WebControls.Menu

    '''<summary>
    '''pnlMaster control.
    '''</summary>
    Protected WithEvents pnlMaster As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''mnuReports control.
    '''</summary>
    Protected WithEvents mnuReports As Global.System.Web.UI.WebControls.Menu

    '''<summary>
    '''pnlReports control.
    '''</summary>
    Protected WithEvents pnlReports As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''mnuQualityCheck control.
    '''</summary>
    Protected WithEvents mnuQualityCheck As Global.System.Web.UI.WebControls.Menu

    '''<summary>
    '''pnlQualityCheck control.
    '''</summary>
    Protected WithEvents pnlQualityCheck As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''lblMainMasterMessage control.
    '''</summary>
    Protected WithEvents lblMainMasterMessage As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''contentMain control.
    '''</summary>
    Protected WithEvents contentMain As Global.System.Web.UI.WebControls.ContentPlaceHolder

    '''<summary>
    '''TabId control.
    '''</summary>
    Protected WithEvents TabId As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''TabIdEngineering control.
    '''</summary>
    Protected WithEvents TabIdEngineering As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''divwaitInProgress control.
    '''</summary>
    Protected WithEvents divwaitInProgress As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''hdAllowWait control.
    '''</summary>
    Protected WithEvents hdAllowWait As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''hdfrecordcount control.
    '''</summary>
    Protected WithEvents hdfrecordcount As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''hdfpageIndex control.
    '''</summary>
    Protected WithEvents hdfpageIndex As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''hdfGUID control.
    '''</summary>
    Protected WithEvents hdfGUID As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''hdIP control.
    '''</summary>
    Protected WithEvents hdIP As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''hdBrowser control.
    '''</summary>
    Protected WithEvents hdBrowser As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''hdOS control.
    '''</summary>
    Protected WithEvents hdOS As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''hdMachineName control.
    '''</summary>
    Protected WithEvents hdMachineName As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''hdfdev control.
    '''</summary>
    Protected WithEvents hdfdev As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''hdfUserId control.
    '''</summary>
    Protected WithEvents hdfUserId As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''Profile property.
    '''</summary>
    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    '''<summary>
    '''ApplicationInstance property.
    '''</summary>
    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property
End Class
