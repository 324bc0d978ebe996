Imports System.Data
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Configuration
Imports System.Web
Imports System.Text
Imports System.Web.UI.HtmlControls
Imports System.Web.Script.Serialization
Imports System.DateTime
Imports BusinessLogicLayer
Imports System.Web.UI.UserControl
Imports System.Net.Mail


Partial Class UserControls_MeasurementBook
    Inherits System.Web.UI.UserControl


    ''' <summary>
    ''' Raised by imgbtnclose_Click only after WorkMaterialVolumeQty has been copied from
    ''' hdTotalQty, so a host handling Close can read the updated total from the property.
    ''' </summary>
    Public Event Close()
    ''' <summary>
    ''' Raised at the end of both save handlers, whether or not the save threw, after the matching
    ''' success flag and, on success, hdMBType have been set.
    ''' </summary>
    Public Event ShowPopup()

#Region "Customer Methods"

    ''' <summary>
    ''' Loads both grids from one GetTaskMeasurements call keyed by HdDocReferenceID, so that hidden
    ''' field must already hold the task id, as InitialiseControl arranges. Table 0 feeds gvDocument
    ''' and the total quantity; table 1 feeds gvMBSteel. Each grid then gets one blank row appended
    ''' for entering a new measurement, which the save handlers skip while its description is empty.
    ''' </summary>
    Private Sub BindGrid()
        Dim rowNumber, rowBreadth, rowDepth, rowLength, SumQty, SumEmptyRowQty, qtyEmpty, qtyTotal, SumQtyinMT, SteelWt, SumSteelWt, qtyinKg As Decimal
        Dim DrDefault, DrDefaultTaskMB As DataRow
        rowNumber = 0
        rowBreadth = 0
        rowDepth = 0
        rowLength = 0
        SumQty = 0
        rowBreadth = 0
        rowNumber = 0
        rowDepth = 0
        rowLength = 0
        qtyEmpty = 0
        qtyTotal = 0
        SumEmptyRowQty = 0
        SteelWt = 0
        SumQtyinMT = 0
        Dim oTaskMeasurementBL As New BusinessLogicLayer.MeasurementBookBL

        Dim dsDocDetails As New DataSet
        ' The returned set must contain at least two tables, since both Tables(0) and Tables(1)
        ' are indexed below.
        dsDocDetails = oTaskMeasurementBL.GetTaskMeasurements(HdDocReferenceID.Value)
        Dim dtDocument As New DataTable
        dtDocument = dsDocDetails.Tables(0)

        For Each dRowDefault As DataRow In dtDocument.Rows

            ' Each field is implicitly converted to Decimal, so Number, Length, Breadth and Depth
            ' must be non-null numeric values in every stored row; a DBNull here throws
            ' InvalidCastException.
            rowNumber = dRowDefault("Number")
            rowLength = dRowDefault("Length")
            rowBreadth = dRowDefault("Breadth")
            rowDepth = dRowDefault("Depth")
            ' Each row adds Number × Length × Breadth × Depth, e.g. 2 × 10 × 0.5 × 0.3 = 3, so two
            ' such rows give a total of 6.
            SumQty = SumQty + (rowNumber * rowLength * rowBreadth * rowDepth)
        Next
        ' The total is written before the blank row is added, so the empty entry row never
        ' contributes to it.
        textTotalQty.Text = SumQty
        ' The new row has every column unset; it becomes the last grid row, where the user can
        ' type a new measurement.
        DrDefault = dtDocument.NewRow()
        dtDocument.Rows.Add(DrDefault)

        ' AcceptChanges marks the appended row as unchanged, so the table holds no pending row
        ' states when it is bound.
        dtDocument.AcceptChanges()
        gvDocument.DataSource = dtDocument
        gvDocument.DataBind()

        Dim DtTaskMesurment As New DataTable
        DtTaskMesurment = dsDocDetails.Tables(1)

        For Each dRowTaskMB As DataRow In DtTaskMesurment.Rows
            rowNumber = dRowTaskMB("Number")
            rowLength = dRowTaskMB("Length")
            rowBreadth = dRowTaskMB("Breadth")
            rowDepth = dRowTaskMB("Depth")
            ' Volume without the Number factor, summed across all steel rows into SumEmptyRowQty.
            qtyEmpty = rowLength * rowBreadth * rowDepth
            SumEmptyRowQty = SumEmptyRowQty + qtyEmpty
            ' Number enters twice, once in the product and again in the ratio, e.g. Length 12,
            ' Breadth 1, Depth 1, Number 33 gives 12 × 33 × (33 / 165) = 396 × 0.2 = 79.2.
            qtyinKg = (rowLength * rowBreadth * rowDepth * rowNumber) * (rowNumber / 165)
            SumQtyinMT = qtyinKg
        Next
        ' The same blank entry row is added to the steel table before binding gvMBSteel.
        DrDefaultTaskMB = DtTaskMesurment.NewRow()
        DtTaskMesurment.Rows.Add(DrDefaultTaskMB)
        DtTaskMesurment.AcceptChanges()
        gvMBSteel.DataSource = DtTaskMesurment
        gvMBSteel.DataBind()

    End Sub

#End Region

    ''' <summary>
    ''' These properties are backed by ViewState, so their values survive postbacks; the host sets
    ''' them before calling InitialiseControl. An unset Integer or Decimal property reads back as 0,
    ''' because Nothing converts to 0.
    ''' </summary>
    Public Property TaskID() As Integer
        Get
            Return ViewState("TaskID")
        End Get
        Set(ByVal value As Integer)
            ViewState("TaskID") = value
        End Set
    End Property
    Public Property DocType() As String
        Get
            Return ViewState("DocType")
        End Get
        Set(ByVal value As String)
            ViewState("DocType") = value
        End Set
    End Property
    Public Property DocTypeId() As Integer
        Get
            Return ViewState("DocTypeId")
        End Get
        Set(ByVal value As Integer)
            ViewState("DocTypeId") = value
        End Set
    End Property
    Public Property TaskName() As String
        Get
            Return ViewState("TaskName")
        End Get
        Set(ByVal value As String)
            ViewState("TaskName") = value
        End Set
    End Property
    ''' <summary>
    ''' Written from hdTotalQty when the control closes, so the host can read the final quantity
    ''' after handling Close.
    ''' </summary>
    Public Property WorkMaterialVolumeQty() As Decimal
        Get
            Return ViewState("WorkMaterialVolumeQty")
        End Get
        Set(ByVal value As Decimal)
            ViewState("WorkMaterialVolumeQty") = value
        End Set
    End Property

    ''' <summary>
    ''' Copies the properties into hidden fields, which are posted back with the form and reach the
    ''' later save and print handlers, and then binds. BindGrid must come last because it reads
    ''' HdDocReferenceID.
    ''' </summary>
    Public Sub InitialiseControl()
        Me.HdDocReferenceID.Value = Me.TaskID
        Me.HdDocType.Value = Me.DocType
        Me.hdDocTypeID.Value = Me.DocTypeId
        Me.lblTaskName.Text = Me.TaskName
        Me.BindGrid()
    End Sub

    Private Sub ExceptionHandler(ByVal ex As System.Exception, Optional ByVal strAdditionalInfo As String = "")

        Try
        Catch exc As Exception
            Response.Write("<h1 style=""font-family: Arial, Helvetica, sans-serif; font-size: 14px; font-weight: bold; color: #FF0000"">" & _
                           "Error in Application</h1> <br />" & exc.ToString())
        End Try

    End Sub

    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init

        Try
            ' EnableEventValidation belongs to the hosting page, so this setting applies to every
            ' control on that page, not only to this control.
            Page.EnableEventValidation = False

        Catch ex As Exception
            ExceptionHandler(ex, New StackTrace().GetFrame(0).GetMethod().Name)
        End Try
    End Sub

    Protected Sub Transactions_MeasurementBook_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try

        Catch ex As Exception
            Dim objStringBuilder As New StringBuilder()
            objStringBuilder.Append("User=" & Session("username"))
            ExceptionHandler(ex, objStringBuilder.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Leaves edit mode and rebinds from the database, so any values typed into the grid but not
    ''' saved are dropped.
    ''' </summary>
    Protected Sub gvDocument_RowCancelingEdit(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewCancelEditEventArgs) Handles gvDocument.RowCancelingEdit
        Try
            gvDocument.EditIndex = -1
            BindGrid()

        Catch ex As Exception
            Dim objStringBuilder As New StringBuilder()
            objStringBuilder.Append("User=" & Session("username"))
            ExceptionHandler(ex, objStringBuilder.ToString())
        End Try
    End Sub

#Region "Measurement Book code"

    ''' <summary>
    ''' Saves every gvDocument row that has a description. ismbsuccess starts at -1, becomes "1"
    ''' once any row is saved, and becomes "0" if anything throws. hdMBType is set to 1 only when
    ''' the whole loop and the rebind finish without an exception.
    ''' </summary>
    Protected Sub imgbtnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgbtnSave.Click

        Dim oMeasurementBookBL As New BusinessLogicLayer.MeasurementBookBL
        ismbsuccess.Value = -1
        Try

            Dim txtDescription, txtnum, txtlen, txtbrd, txtdpt, txtQty, txtRemark, txtChainageFrom, txtChainageTo As TextBox
            Dim grdddlside As DropDownList
            Dim hdQty As HiddenField
            Dim gvRow As GridViewRow

            'Saving task Measurement
            For Each gvRow In gvDocument.Rows
                txtDescription = DirectCast(gvRow.FindControl("textDescription"), TextBox)
                txtnum = DirectCast(gvRow.FindControl("textNumber"), TextBox)
                txtlen = DirectCast(gvRow.FindControl("textLength"), TextBox)
                txtbrd = DirectCast(gvRow.FindControl("textBreadth"), TextBox)
                txtdpt = DirectCast(gvRow.FindControl("textDepth"), TextBox)
                txtQty = DirectCast(gvRow.FindControl("textQty"), TextBox)
                txtRemark = DirectCast(gvRow.FindControl("textRemark"), TextBox)
                txtChainageFrom = DirectCast(gvRow.FindControl("txtChainageFrom"), TextBox)
                txtChainageTo = DirectCast(gvRow.FindControl("txtChainageTo"), TextBox)

                grdddlside = DirectCast(gvRow.FindControl("ddlSide"), DropDownList)

                hdQty = DirectCast(gvRow.FindControl("hdQty"), HiddenField)
                ' Cell 0 holds the row's id. The appended blank row renders "&nbsp;", so it is set
                ' to 0 first and Convert.ToInt32 always receives a number.
                If gvRow.Cells(0).Text.Trim() = "&nbsp;" Then
                    gvRow.Cells(0).Text = 0
                End If
                If txtDescription.Text.Trim() <> String.Empty Then

                    ' Val reads only the leading numeric text, e.g. Val("12.5m") = 12.5 and
                    ' Val("abc") = 0. The quantity comes from the hdQty hidden field, not from
                    ' textQty. Session("Username") and Session("CompName") must exist; otherwise
                    ' ToString throws and the flag becomes "0".
                    oMeasurementBookBL.SaveMeasurements(Convert.ToInt32(gvRow.Cells(0).Text), HdDocReferenceID.Value, txtDescription.Text.Trim, Val(txtnum.Text), Val(txtlen.Text), Val(txtbrd.Text), Val(txtdpt.Text), Val(hdQty.Value), txtRemark.Text.Trim, 0, txtChainageFrom.Text, txtChainageTo.Text, grdddlside.SelectedValue, 0, Session("Username").ToString(), Session("CompName").ToString())

                    ismbsuccess.Value = "1"
                End If
            Next

            BindGrid()


            ' Marks the general measurement book as the one last saved, in contrast to 2 for
            ' steel.
            hdMBType.Value = 1
        Catch ee As Exception
            ismbsuccess.Value = "0"
        End Try
        RaiseEvent ShowPopup()
    End Sub

    Protected Sub imgbtnRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgbtnRemove.Click
        Dim oMeasurementbookBL As New BusinessLogicLayer.MeasurementBookBL

        Dim cbSelect As CheckBox
        Dim gvRow As GridViewRow
        For Each gvRow In gvDocument.Rows
            cbSelect = DirectCast(gvRow.FindControl("cbSelect"), CheckBox)

            If cbSelect.Checked = True Then

            End If

        Next
    End Sub

    ''' <summary>
    ''' Hides the id column in the header and data rows; the save handlers still read that id from
    ''' Cells(0).
    ''' </summary>
    Protected Sub gvDocument_RowCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles gvDocument.RowCreated

        If e.Row.RowType = DataControlRowType.DataRow Or e.Row.RowType = DataControlRowType.Header Then
            e.Row.Cells(0).Visible = False
        End If
    End Sub

    Protected Sub imgbtnclose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgbtnclose.Click
        ' hdTotalQty must hold numeric text, because it is converted to Decimal here outside any
        ' Try block.
        WorkMaterialVolumeQty = hdTotalQty.Value
        RaiseEvent Close()
    End Sub

    ''' <summary>
    ''' The side list is fetched on every RowDataBound event, header and footer included, but it is
    ''' applied only to data rows.
    ''' </summary>
    Protected Sub gvDocument_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles gvDocument.RowDataBound
        Dim oMeasurementBookBL As New BusinessLogicLayer.MeasurementBookBL
        Dim oDtSide As DataTable
        oDtSide = oMeasurementBookBL.GetSide()
        If e.Row.RowType = DataControlRowType.DataRow Then

            Dim grdddlSide As DropDownList
            Dim grdSide As HiddenField

            grdddlSide = DirectCast(e.Row.FindControl("ddlSide"), DropDownList)
            grdSide = DirectCast(e.Row.FindControl("hdSide"), HiddenField)

            grdddlSide.DataSource = oDtSide
            ' road_side serves as both the value and the text of each option, so the hidden hdSide
            ' must hold that same text for preselection to work.
            grdddlSide.DataValueField = oDtSide.Columns("road_side").ToString
            grdddlSide.DataTextField = oDtSide.Columns("road_side").ToString
            grdddlSide.DataBind()
            Dim li As ListItem = New ListItem()
            li.Text = "Select"
            li.Value = 0
            ' "Select", with value 0, is placed first. Setting SelectedValue to a value that is
            ' not in the list throws, so hdSide must hold a listed side or be empty.
            grdddlSide.Items.Insert(0, li)
            ' An empty hdSide leaves the first item, "Select", chosen.
            If grdSide.Value <> "" Then
                grdddlSide.SelectedValue = grdSide.Value
            End If
        End If
    End Sub

#End Region

#Region "Measurement Book Steel code"


    Protected Sub gvMBSteel_RowCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles gvMBSteel.RowCreated

        If e.Row.RowType = DataControlRowType.DataRow Or e.Row.RowType = DataControlRowType.Header Then
            e.Row.Cells(0).Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Fills each data row's material list with Material_Name as the text and Material_Id as the
    ''' value, with "Select" (0) first.
    ''' </summary>
    Protected Sub gvMBSteel_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles gvMBSteel.RowDataBound
        Dim oMeasurementBookBL As New BusinessLogicLayer.MeasurementBookBL
        Dim oDtMaterial As DataTable
        oDtMaterial = oMeasurementBookBL.GetMaterial()
        If e.Row.RowType = DataControlRowType.DataRow Then

            Dim gvddlMaterial As DropDownList
            Dim grdMaterialId As HiddenField

            gvddlMaterial = DirectCast(e.Row.FindControl("ddlMaterial"), DropDownList)
            grdMaterialId = DirectCast(e.Row.FindControl("hdMaterialId"), HiddenField)

            gvddlMaterial.DataSource = oDtMaterial
            gvddlMaterial.DataValueField = oDtMaterial.Columns("Material_Id").ToString
            gvddlMaterial.DataTextField = oDtMaterial.Columns("Material_Name").ToString
            gvddlMaterial.DataBind()
            Dim li As ListItem = New ListItem()
            li.Text = "Select"
            li.Value = 0
            gvddlMaterial.Items.Insert(0, li)
            ' Both "0" and "" mean no stored material, so "Select" stays chosen; any other id must
            ' exist in the list.
            If grdMaterialId.Value <> "0" And grdMaterialId.Value <> "" Then
                gvddlMaterial.SelectedValue = grdMaterialId.Value
            End If
        End If
    End Sub

    ''' <summary>
    ''' Steel counterpart of imgbtnSave_Click. It uses the flag ismbsteelsuccess and sets hdMBType
    ''' to 2 on success, and it sends the steel grid's values through the same SaveMeasurements
    ''' call.
    ''' </summary>
    Protected Sub btnSave_MBSteel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave_MBSteel.Click
        Dim oMeasurementBookBL As New BusinessLogicLayer.MeasurementBookBL
        ismbsteelsuccess.Value = -1
        Try

            Dim txtDescription, txtnum, txtlen, txtbrd, txtdpt, txtQty As TextBox
            Dim hdfdiaofrod, hdQty As HiddenField
            Dim gvRow As GridViewRow
            Dim ddlMaterial As DropDownList
            'Saving task Measurement
            For Each gvRow In gvMBSteel.Rows
                txtDescription = DirectCast(gvRow.FindControl("textDescription"), TextBox)
                txtnum = DirectCast(gvRow.FindControl("textNumber"), TextBox)
                txtlen = DirectCast(gvRow.FindControl("textLength"), TextBox)
                txtbrd = DirectCast(gvRow.FindControl("textBreadth"), TextBox)
                txtdpt = DirectCast(gvRow.FindControl("textDepth"), TextBox)
                txtQty = DirectCast(gvRow.FindControl("textQty"), TextBox)
                hdQty = DirectCast(gvRow.FindControl("hdQty"), HiddenField)
                hdfdiaofrod = DirectCast(gvRow.FindControl("hdDiaofrod"), HiddenField)
                ddlMaterial = DirectCast(gvRow.FindControl("ddlMaterial"), DropDownList)

                If gvRow.Cells(0).Text.Trim() = "&nbsp;" Then
                    gvRow.Cells(0).Text = 0
                End If
                If txtDescription.Text.Trim() <> String.Empty Then
                    ' Compared with the general save, the Number argument takes hdDiaofrod rather
                    ' than textNumber. The remark is empty, the chainage and side arguments are 0,
                    ' and the selected material id takes the slot where the general save passes 0.
                    oMeasurementBookBL.SaveMeasurements(Convert.ToInt32(gvRow.Cells(0).Text), HdDocReferenceID.Value, txtDescription.Text.Trim, Val(hdfdiaofrod.Value), Val(txtlen.Text), Val(txtbrd.Text), Val(txtdpt.Text), Val(hdQty.Value), String.Empty, 0, 0, 0, 0, ddlMaterial.SelectedValue, Session("Username").ToString(), Session("CompName").ToString())
                    ismbsteelsuccess.Value = 1
                End If
            Next

            BindGrid()
            hdMBType.Value = 2
        Catch ee As Exception
            ismbsteelsuccess.Value = 0
        End Try
        RaiseEvent ShowPopup()
    End Sub


    Protected Sub btnPrint_MBSteel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPrint_MBSteel.Click

        Try
            Dim rptFile As String = "MB_Steel"
            Dim MBOfDoc As String
            MBOfDoc = hdAllTaskMB_Id.Value
            ' Drops trailing commas from the id list, e.g. "4,7,9," becomes "4,7,9".
            MBOfDoc = MBOfDoc.TrimEnd(",")
            hdMode.Value = 1
            Dim openNewWindow As URLMessage
            openNewWindow = New URLMessage
            Dim url As String = ""
            Dim encReportUrlVal As String = ""

            ' When the IsExeceedReportLimit setting is missing, Convert.ToBoolean(Nothing) returns
            ' False, so the relative ViewReport.aspx branch is used.
            If Not ConfigurationManager.AppSettings("IsExeceedReportLimit") Is Nothing And Convert.ToBoolean(ConfigurationManager.AppSettings("IsExeceedReportLimit")) Then


                ' ReportingUrl must be configured whenever the flag is true. The whole query
                ' string, including the session GUID, is encrypted by URLMessage and appended to
                ' that base URL.
                Dim MB_Steel_PreReportingUrl As String = ConfigurationManager.AppSettings("ReportingUrl").ToString()
                encReportUrlVal = openNewWindow.Encrypt("FileName=" & rptFile & "&MbId=" & MBOfDoc & "&Mode=" & hdMode.Value & "&ReportFor=MB_Steel&GUID=" & SessionManager.GUID)
                url = MB_Steel_PreReportingUrl & encReportUrlVal


                ' JavaScriptStringEncode escapes quotes and backslashes, so the URL cannot end the
                ' single-quoted JavaScript literal.
                Dim script = "window.open('" & HttpUtility.JavaScriptStringEncode(url) & "', '_blank', 'toolbar=yes, scrollbars=yes, resizable=yes, top=0, left=0, width=1000, height=650');"

                ' Both branches register under the same key "r". Only one branch runs per click,
                ' so a single startup script is emitted to open the report window.
                ScriptManager.RegisterStartupScript(Me, GetType(String), "r", script, True)

            Else
                ' Only the id list is URL-encoded here; the file name and mode are fixed values
                ' set above.
                Dim reportUrl As String = "../ReportPages/ViewReport.aspx?FileName=" & rptFile & "&MbId=" & HttpUtility.UrlEncode(MBOfDoc) & "&Mode=" & hdMode.Value & " "
                Dim js As String = "window.open('" & HttpUtility.JavaScriptStringEncode(reportUrl) & "', '_blank', 'toolbar=yes, scrollbars=yes, resizable=yes, top=0, left=0, width=1000, height=650');"
                ScriptManager.RegisterStartupScript(Me, GetType(String), "r", js, True)
            End If


        Catch ex As Exception
            Dim objStringBuilder As New StringBuilder()
            objStringBuilder.Append("User=" & Session("username"))
            ExceptionHandler(ex, objStringBuilder.ToString())
        End Try

    End Sub
#End Region


End Class
