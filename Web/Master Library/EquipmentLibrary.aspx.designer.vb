Partial Public Class Master_Library_EquipmentLibrary

    '''<summary>
    '''lblErrorMessage control.
    '''</summary>
    Protected WithEvents lblErrorMessage As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblSuccessMessage control.
    '''</summary>
    Protected WithEvents lblSuccessMessage As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''ddlLibrary control.
    '''</summary>
    Protected WithEvents ddlLibrary As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''Image1 control.
    '''</summary>
    Protected WithEvents Image1 As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''HdEquipmentID control.
    '''</summary>
    Protected WithEvents HdEquipmentID As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''SearchEquipPopUp control.
    '''</summary>
    Protected WithEvents SearchEquipPopUp As Global.UserControls_SearchPopup

    '''<summary>
    '''imgbtnSearch control.
    '''</summary>
    Protected WithEvents imgbtnSearch As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''imgbtnAddNewGroup control.
    '''</summary>
    Protected WithEvents imgbtnAddNewGroup As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''imgbtnAddNew control.
    '''</summary>
    Protected WithEvents imgbtnAddNew As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''imgbtnPrint control.
    '''</summary>
    Protected WithEvents imgbtnPrint As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnexcel control.
    '''</summary>
    Protected WithEvents btnexcel As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''divButtonGroup control.
    '''</summary>
    Protected WithEvents divButtonGroup As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''imgbtnCutTreeNode control.
    '''</summary>
    Protected WithEvents imgbtnCutTreeNode As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''imgbtnPasteTreeNode control.
    '''</summary>
    Protected WithEvents imgbtnPasteTreeNode As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''divButtonGroup_CutPaste control.
    '''</summary>
    Protected WithEvents divButtonGroup_CutPaste As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''OUTER control.
    '''</summary>
    Protected WithEvents OUTER As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''tvw control.
    '''</summary>
    Protected WithEvents tvw As Global.UCHighriseEngineeringTreeview

    '''<summary>
    '''lblGroupHead control.
    '''</summary>
    Protected WithEvents lblGroupHead As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtGroupName control.
    '''</summary>
    Protected WithEvents txtGroupName As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''imgbtnAddGroup control.
    '''</summary>
    Protected WithEvents imgbtnAddGroup As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''imgbtnRemoveGroup control.
    '''</summary>
    Protected WithEvents imgbtnRemoveGroup As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''divAddGroup control.
    '''</summary>
    Protected WithEvents divAddGroup As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblEquipHead control.
    '''</summary>
    Protected WithEvents lblEquipHead As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtEqpName control.
    '''</summary>
    Protected WithEvents txtEqpName As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtHireRate control.
    '''</summary>
    Protected WithEvents txtHireRate As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''ddlTaxScheme control.
    '''</summary>
    Protected WithEvents ddlTaxScheme As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''lblTaxAmount control.
    '''</summary>
    Protected WithEvents lblTaxAmount As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''hdfTaxAmount control.
    '''</summary>
    Protected WithEvents hdfTaxAmount As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''lblPriceIncludingtax control.
    '''</summary>
    Protected WithEvents lblPriceIncludingtax As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''hdfPriceIncludingtax control.
    '''</summary>
    Protected WithEvents hdfPriceIncludingtax As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''txtRunCost control.
    '''</summary>
    Protected WithEvents txtRunCost As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtEqpCost control.
    '''</summary>
    Protected WithEvents txtEqpCost As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtEOQ control.
    '''</summary>
    Protected WithEvents txtEOQ As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''ddlUnit control.
    '''</summary>
    Protected WithEvents ddlUnit As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''ImgBtnUploadImage control.
    '''</summary>
    Protected WithEvents ImgBtnUploadImage As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''imgupload control.
    '''</summary>
    Protected WithEvents imgupload As Global.UserControls_ImageUpload

    '''<summary>
    '''imgEqp control.
    '''</summary>
    Protected WithEvents imgEqp As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''lblImage control.
    '''</summary>
    Protected WithEvents lblImage As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''imgbtnImageUpload control.
    '''</summary>
    Protected WithEvents imgbtnImageUpload As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''imgBtnRemoveImage control.
    '''</summary>
    Protected WithEvents imgBtnRemoveImage As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''imgbtnSave control.
    '''</summary>
    Protected WithEvents imgbtnSave As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''imgbtnRemove control.
    '''</summary>
    Protected WithEvents imgbtnRemove As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''divDetailSection control.
    '''</summary>
    Protected WithEvents divDetailSection As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''hdChildCount control.
    '''</summary>
    Protected WithEvents hdChildCount As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''hdNodeType control.
    '''</summary>
    Protected WithEvents hdNodeType As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''hdSelectedNode control.
    '''</summary>
    Protected WithEvents hdSelectedNode As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''hdNodePath control.
    '''</summary>
    Protected WithEvents hdNodePath As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''hdDocTypeID control.
    '''</summary>
    Protected WithEvents hdDocTypeID As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''hDDocType control.
    '''</summary>
    Protected WithEvents hDDocType As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''hdFilePath control.
    '''</summary>
    Protected WithEvents hdFilePath As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''hdnSearchNodeTreeID control.
    '''</summary>
    Protected WithEvents hdnSearchNodeTreeID As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''hdpagetypeID control.
    '''</summary>
    Protected WithEvents hdpagetypeID As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''hdLibraryTreeScrollPosition control.
    '''</summary>
    Protected WithEvents hdLibraryTreeScrollPosition As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''hdnSelectedNodeTreeID control.
    '''</summary>
    Protected WithEvents hdnSelectedNodeTreeID As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnCutNodeTreeID control.
    '''</summary>
    Protected WithEvents hdnCutNodeTreeID As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''hdnLibraryNoForCutNode control.
    '''</summary>
    Protected WithEvents hdnLibraryNoForCutNode As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''hdnSelectedNodeType control.
    '''</summary>
    Protected WithEvents hdnSelectedNodeType As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''hdnSelectedNodeNo control.
    '''</summary>
    Protected WithEvents hdnSelectedNodeNo As Global.System.Web.UI.WebControls.HiddenField
End Class
