' Backs an ASP.NET page for maintaining HSN/SAC codes. On first load it binds the grid to one
' blank row, and two shared web methods read and save codes through HsnSacCodeBL. The read method
' returns the whole DataSet as XML, and the save method returns the business layer's string
' result. Errors raised during load go to ExceptionHandler, which adds session context and shows
' the message returned by the error service in lblMessage.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Text
Imports System.Web.UI
Imports System.Data
Imports BusinessLogicLayer
Imports System.Configuration.ConfigurationManager
Imports System.Web
Imports System.Web.SessionState
Imports System.Web.Profile
Imports HighriseEntityFramework

Public Class Transactions_HsnSacCode
    Inherits PageBase
    Implements IRequiresSessionState


#Region "Global Declaration"

    Protected ReadOnly Property Profile() As DefaultProfile
        Get
            Return CType(Me.Context.Profile, DefaultProfile)
        End Get
    End Property

#End Region

#Region "Form Load"


    ''' <summary>
    ''' Postbacks skip the binding, so the grid keeps whatever view state restored.
    ''' </summary>
    Protected Overrides Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        MyBase.Page_Load(sender, e)
        Try
            If Not IsPostBack Then
                Me.BindDummyRow()
            End If

        Catch ex As Exception
            Dim strBuilder As New StringBuilder()
            strBuilder.Append("User=" & Session("username"))
            ExceptionHandler(ex, strBuilder.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' If logging or setting the label throws, the raw exception text is written straight into the
    ''' response instead.
    ''' </summary>
    Private Sub ExceptionHandler(ByVal ex As Exception, ByVal strAdditionalInfo As String)
        Try
            'Error handling

            Dim strBuilder As New StringBuilder()
            strBuilder.Append("User=" & Session("username"))
            strBuilder.Append("; CurrentCompany=" & Session("CurrentCompany"))
            strBuilder.Append("; CurrentProject=" & Session("CurrentProject"))

            If strAdditionalInfo.Length > 0 Then
                strBuilder.Append("; Additional Info=" + strAdditionalInfo)
            End If

            lblMessage.Visible = True
            lblMessage.InnerText = Services.ErrorHandlingService(ex, strBuilder.ToString)
        Catch exError As Exception
            Response.Write("<h1 style=""font-family: Arial, Helvetica, sans-serif; font-size: 14px; font-weight: bold; color: #FF0000"">Error in Application</h1> <br />" + exError.ToString)
        End Try
    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' One blank row is added so DataBind renders a row with Code, Description and Code_Type rather
    ''' than an empty grid.
    ''' </summary>
    Private Sub BindDummyRow()
        Dim dt As DataTable = New DataTable()
        dt.Columns.Add("Code")
        dt.Columns.Add("Description")
        dt.Columns.Add("Code_Type")

        dt.Rows.Add()
        gvHSNSACCode.DataSource = dt
        gvHSNSACCode.DataBind()
    End Sub

#End Region

#Region "WebMethod"

    <WebMethod()>
    Public Shared Function GetHsnSacCode() As String
        Dim HSNSAC_CodeBl As HsnSacCodeBL = New HsnSacCodeBL()
        Dim ObjDs As DataSet
        ObjDs = New DataSet()
        ' The DataSet created on the previous line is replaced by the one returned for argument 0;
        ' GetXml serializes its rows without schema.
        ObjDs = HSNSAC_CodeBl.GetHSNSAC_Code(0)
        Return ObjDs.GetXml()
    End Function
    <WebMethod()>
    Public Shared Function InsertUpdateHsnSacCode(ByVal HSNSACCode As String, ByVal Description As String, ByVal HSNSACType As Integer, ByVal Mode As Integer, ByVal PreHSNSACCode As Integer) As String
        Dim objDesc As HSNSACCode = New HSNSACCode()
        Dim code_bl As HsnSacCodeBL = New HsnSacCodeBL()

        objDesc.Code = HSNSACCode
        objDesc.Description = Description
        objDesc.Code_Type = HSNSACType
        objDesc.Mode = Mode
        ' PrevCode is the integer turned into text, so 0401 arrives as 401 and becomes "401".
        objDesc.PrevCode = CStr(PreHSNSACCode)

        Return code_bl.HSNSACCode_InsertUpdate(objDesc)
    End Function

#End Region


End Class
