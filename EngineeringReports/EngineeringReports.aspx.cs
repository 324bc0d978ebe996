/*
 * Runs a Web Forms page where a signed-in user picks a project, optionally a task node in a tree
 * control, a report and optional date and status filters, then opens the report in a new window or
 * exports it to Excel. Choosing a project fills the tree and the category list. Selecting a node
 * copies its task number, tree id and title into hidden fields that the print and export handlers
 * read back. Printing registers a window.open script for a report URL, and export sends the built
 * file names to the client-side ExportExcel function as JSON.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Configuration;
using System.Data;
using System.IO;
using System.Linq;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using Newtonsoft.Json;
using OfficeOpenXml;
using System.Web;
using System.Web.UI;
using AjaxControlToolkit;
using System.Web.UI.WebControls;
using System.Diagnostics;
using System.Runtime.CompilerServices;
using BusinessLogicLayer;
using HighriseEntityFramework;



/// <summary>
/// Implementing IRequiresSessionState gives the page read and write access to Session, which the
/// handlers use for the user name, company name, user id and role checks. Each control property
/// below stores its control in a private backing field. The setters that wire events detach the
/// handler from the old control before attaching it to the new one.
/// </summary>
public class EngineeringReports : System.Web.UI.Page, System.Web.SessionState.IRequiresSessionState
{
    private UpdateProgress _UpdateProgressTaskReport;
    protected virtual UpdateProgress UpdateProgressTaskReport
    {
        [DebuggerNonUserCode()]
        get { return _UpdateProgressTaskReport; }
        // The Synchronized attribute locks on the page instance while the setter runs, so two
        // assignments to this property cannot interleave.
        [MethodImpl(MethodImplOptions.Synchronized)]
        [DebuggerNonUserCode()]
        set { _UpdateProgressTaskReport = value; }
    }

    private System.Web.UI.HtmlControls.HtmlGenericControl _lblMessage;
    protected virtual System.Web.UI.HtmlControls.HtmlGenericControl lblMessage
    {
        [DebuggerNonUserCode()]
        get { return _lblMessage; }
        [MethodImpl(MethodImplOptions.Synchronized)]
        [DebuggerNonUserCode()]
        set { _lblMessage = value; }
    }

    private DropDownList _ddlProjectList;
    protected virtual DropDownList ddlProjectList
    {
        [DebuggerNonUserCode()]
        get { return _ddlProjectList; }
        [MethodImpl(MethodImplOptions.Synchronized)]
        [DebuggerNonUserCode()]
        set
        {
            // Reassigning the control moves the handler: it comes off the old instance and goes
            // onto the new one, so a control is never left with a stale subscription or a doubled
            // one.
            EventHandler obj = ddlProjectList_SelectedIndexChanged;
            if (_ddlProjectList != null)
            {
                _ddlProjectList.SelectedIndexChanged -= obj;
            }
            _ddlProjectList = value;
            if (_ddlProjectList != null)
            {
                _ddlProjectList.SelectedIndexChanged += obj;
            }
        }
    }

    private System.Web.UI.HtmlControls.HtmlAnchor _Image1;
    protected virtual System.Web.UI.HtmlControls.HtmlAnchor Image1
    {
        [DebuggerNonUserCode()]
        get { return _Image1; }
        [MethodImpl(MethodImplOptions.Synchronized)]
        [DebuggerNonUserCode()]
        set { _Image1 = value; }
    }

    private UserControls_UCHighriseEngineeringTreeview_ContextMenu _tvw;
    protected virtual UserControls_UCHighriseEngineeringTreeview_ContextMenu tvw
    {
        [DebuggerNonUserCode()]
        get { return _tvw; }
        [MethodImpl(MethodImplOptions.Synchronized)]
        [DebuggerNonUserCode()]
        set
        {
            // Two events come from the tree control: node selection goes to TreeNodeSelected,
            // which fills the hidden fields, and node expansion goes to tvw_TreeNode_Expand, which
            // loads that node's children on demand.
            UserControls_UCHighriseEngineeringTreeview_ContextMenu.UCHighriseEngineeringTreeview_TreeNode_NodeSelectedEventHandler obj = TreeNodeSelected;
            UserControls_UCHighriseEngineeringTreeview_ContextMenu.UCHighriseEngineeringTreeview_TreeNode_ExpandEventHandler obj2 = tvw_TreeNode_Expand;
            if (_tvw != null)
            {
                _tvw.UCHighriseEngineeringTreeview_TreeNode_NodeSelected -= obj;
                _tvw.UCHighriseEngineeringTreeview_TreeNode_Expand -= obj2;
            }
            _tvw = value;
            if (_tvw != null)
            {
                _tvw.UCHighriseEngineeringTreeview_TreeNode_NodeSelected += obj;
                _tvw.UCHighriseEngineeringTreeview_TreeNode_Expand += obj2;
            }
        }
    }

    private Label _lblTaskDetails;
    protected virtual Label lblTaskDetails
    {
        [DebuggerNonUserCode()]
        get { return _lblTaskDetails; }
        [MethodImpl(MethodImplOptions.Synchronized)]
        [DebuggerNonUserCode()]
        set { _lblTaskDetails = value; }
    }

    private RadioButtonList _rbtnReportList;
    protected virtual RadioButtonList rbtnReportList
    {
        [DebuggerNonUserCode()]
        get { return _rbtnReportList; }
        [MethodImpl(MethodImplOptions.Synchronized)]
        [DebuggerNonUserCode()]
        set
        {
            // Changing the chosen report runs rbtnReportList_SelectedIndexChanged, which shows or
            // hides the filter panels and then clears the filters through btnReset_Click.
            EventHandler obj = rbtnReportList_SelectedIndexChanged;
            if (_rbtnReportList != null)
            {
                _rbtnReportList.SelectedIndexChanged -= obj;
            }
            _rbtnReportList = value;
            if (_rbtnReportList != null)
            {
                _rbtnReportList.SelectedIndexChanged += obj;
            }
        }
    }

    private TextBox _txtBuiltUpArea;
    protected virtual TextBox txtBuiltUpArea
    {
        [DebuggerNonUserCode()]
        get { return _txtBuiltUpArea; }
        [MethodImpl(MethodImplOptions.Synchronized)]
        [DebuggerNonUserCode()]
        set { _txtBuiltUpArea = value; }
    }

    private System.Web.UI.HtmlControls.HtmlGenericControl _divBuiltUpArea;
    protected virtual System.Web.UI.HtmlControls.HtmlGenericControl divBuiltUpArea
    {
        [DebuggerNonUserCode()]
        get { return _divBuiltUpArea; }
        [MethodImpl(MethodImplOptions.Synchronized)]
        [DebuggerNonUserCode()]
        set { _divBuiltUpArea = value; }
    }

    private CheckBox _chkShowBasic;
    protected virtual CheckBox chkShowBasic
    {
        [DebuggerNonUserCode()]
        get { return _chkShowBasic; }
        [MethodImpl(MethodImplOptions.Synchronized)]
        [DebuggerNonUserCode()]
        set { _chkShowBasic = value; }
    }

    private System.Web.UI.HtmlControls.HtmlGenericControl _divchkShowBasic;
    protected virtual System.Web.UI.HtmlControls.HtmlGenericControl divchkShowBasic
    {
        [DebuggerNonUserCode()]
        get { return _divchkShowBasic; }
        [MethodImpl(MethodImplOptions.Synchronized)]
        [DebuggerNonUserCode()]
        set { _divchkShowBasic = value; }
    }

    private Label _lblCategory;
    protected virtual Label lblCategory
    {
        [DebuggerNonUserCode()]
        get { return _lblCategory; }
        [MethodImpl(MethodImplOptions.Synchronized)]
        [DebuggerNonUserCode()]
        set { _lblCategory = value; }
    }

    private DropDownList _ddlCategory;
    protected virtual DropDownList ddlCategory
    {
        [DebuggerNonUserCode()]
        get { return _ddlCategory; }
        [MethodImpl(MethodImplOptions.Synchronized)]
        [DebuggerNonUserCode()]
        set { _ddlCategory = value; }
    }

    private System.Web.UI.HtmlControls.HtmlGenericControl _divCatgory;
    protected virtual System.Web.UI.HtmlControls.HtmlGenericControl divCatgory
    {
        [DebuggerNonUserCode()]
        get { return _divCatgory; }
        [MethodImpl(MethodImplOptions.Synchronized)]
        [DebuggerNonUserCode()]
        set { _divCatgory = value; }
    }

    private Label _lblApply;
    protected virtual Label lblApply
    {
        [DebuggerNonUserCode()]
        get { return _lblApply; }
        [MethodImpl(MethodImplOptions.Synchronized)]
        [DebuggerNonUserCode()]
        set { _lblApply = value; }
    }

    private CheckBox _chkApply;
    protected virtual CheckBox chkApply
    {
        [DebuggerNonUserCode()]
        get { return _chkApply; }
        [MethodImpl(MethodImplOptions.Synchronized)]
        [DebuggerNonUserCode()]
        set
        {
            // Ticking or clearing the Apply box runs chkApply_CheckedChanged, which enables the
            // filter controls and loads the date types that fit the chosen report.
            EventHandler obj = chkApply_CheckedChanged;
            if (_chkApply != null)
            {
                _chkApply.CheckedChanged -= obj;
            }
            _chkApply = value;
            if (_chkApply != null)
            {
                _chkApply.CheckedChanged += obj;
            }
        }
    }

    private Label _lblDateType;
    protected virtual Label lblDateType
    {
        [DebuggerNonUserCode()]
        get { return _lblDateType; }
        [MethodImpl(MethodImplOptions.Synchronized)]
        [DebuggerNonUserCode()]
        set { _lblDateType = value; }
    }

    private DropDownList _ddlDateType;
    protected virtual DropDownList ddlDateType
    {
        [DebuggerNonUserCode()]
        get { return _ddlDateType; }
        [MethodImpl(MethodImplOptions.Synchronized)]
        [DebuggerNonUserCode()]
        set

        {
            // Unlike the other dropdowns, no server handler is attached here, so the date type is
            // only read when a report is printed or exported.
            _ddlDateType = value;


        }
    }

    private Label _lblStatus;
    protected virtual Label lblStatus
    {
        [DebuggerNonUserCode()]
        get { return _lblStatus; }
        [MethodImpl(MethodImplOptions.Synchronized)]
        [DebuggerNonUserCode()]
        set { _lblStatus = value; }
    }

    private CheckBoxList _chklistStatus;
    protected virtual CheckBoxList chklistStatus
    {
        [DebuggerNonUserCode()]
        get { return _chklistStatus; }
        [MethodImpl(MethodImplOptions.Synchronized)]
        [DebuggerNonUserCode()]
        set { _chklistStatus = value; }
    }

    private Label _lblFromDate;
    protected virtual Label lblFromDate
    {
        [DebuggerNonUserCode()]
        get { return _lblFromDate; }
        [MethodImpl(MethodImplOptions.Synchronized)]
        [DebuggerNonUserCode()]
        set { _lblFromDate = value; }
    }

    private TextBox _txtFromDate_TaskVar;
    protected virtual TextBox txtFromDate_TaskVar
    {
        [DebuggerNonUserCode()]
        get { return _txtFromDate_TaskVar; }
        [MethodImpl(MethodImplOptions.Synchronized)]
        [DebuggerNonUserCode()]
        set { _txtFromDate_TaskVar = value; }
    }

    private RegularExpressionValidator _RegularExpressionValidator5;
    protected virtual RegularExpressionValidator RegularExpressionValidator5
    {
        [DebuggerNonUserCode()]
        get { return _RegularExpressionValidator5; }
        [MethodImpl(MethodImplOptions.Synchronized)]
        [DebuggerNonUserCode()]
        set { _RegularExpressionValidator5 = value; }
    }

    private RegularExpressionValidator _RegularExpressionValidator6;
    protected virtual RegularExpressionValidator RegularExpressionValidator6
    {
        [DebuggerNonUserCode()]
        get { return _RegularExpressionValidator6; }
        [MethodImpl(MethodImplOptions.Synchronized)]
        [DebuggerNonUserCode()]
        set { _RegularExpressionValidator6 = value; }
    }

    private Label _lblToDate;
    protected virtual Label lblToDate
    {
        [DebuggerNonUserCode()]
        get { return _lblToDate; }
        [MethodImpl(MethodImplOptions.Synchronized)]
        [DebuggerNonUserCode()]
        set { _lblToDate = value; }
    }

    private TextBox _txtToDate_TaskVar;
    protected virtual TextBox txtToDate_TaskVar
    {
        [DebuggerNonUserCode()]
        get { return _txtToDate_TaskVar; }
        [MethodImpl(MethodImplOptions.Synchronized)]
        [DebuggerNonUserCode()]
        set { _txtToDate_TaskVar = value; }
    }

    private RegularExpressionValidator _RegularExpressionValidator7;
    protected virtual RegularExpressionValidator RegularExpressionValidator7
    {
        [DebuggerNonUserCode()]
        get { return _RegularExpressionValidator7; }
        [MethodImpl(MethodImplOptions.Synchronized)]
        [DebuggerNonUserCode()]
        set { _RegularExpressionValidator7 = value; }
    }

    private RegularExpressionValidator _RegularExpressionValidator8;
    protected virtual RegularExpressionValidator RegularExpressionValidator8
    {
        [DebuggerNonUserCode()]
        get { return _RegularExpressionValidator8; }
        [MethodImpl(MethodImplOptions.Synchronized)]
        [DebuggerNonUserCode()]
        set { _RegularExpressionValidator8 = value; }
    }

    private UpdatePanel _uppnlfilter;
    protected virtual UpdatePanel uppnlfilter
    {
        [DebuggerNonUserCode()]
        get { return _uppnlfilter; }
        [MethodImpl(MethodImplOptions.Synchronized)]
        [DebuggerNonUserCode()]
        set { _uppnlfilter = value; }
    }

    private System.Web.UI.HtmlControls.HtmlGenericControl _divDetail;
    protected virtual System.Web.UI.HtmlControls.HtmlGenericControl divDetail
    {
        [DebuggerNonUserCode()]
        get { return _divDetail; }
        [MethodImpl(MethodImplOptions.Synchronized)]
        [DebuggerNonUserCode()]
        set { _divDetail = value; }
    }

    private RadioButton _rdoPlanDate;
    protected virtual RadioButton rdoPlanDate
    {
        [DebuggerNonUserCode()]
        get { return _rdoPlanDate; }
        [MethodImpl(MethodImplOptions.Synchronized)]
        [DebuggerNonUserCode()]
        set { _rdoPlanDate = value; }
    }

    private RadioButton _rdoPlanFinish;
    protected virtual RadioButton rdoPlanFinish
    {
        [DebuggerNonUserCode()]
        get { return _rdoPlanFinish; }
        [MethodImpl(MethodImplOptions.Synchronized)]
        [DebuggerNonUserCode()]
        set { _rdoPlanFinish = value; }
    }

    private TextBox _txtFromDate;
    protected virtual TextBox txtFromDate
    {
        [DebuggerNonUserCode()]
        get { return _txtFromDate; }
        [MethodImpl(MethodImplOptions.Synchronized)]
        [DebuggerNonUserCode()]
        set { _txtFromDate = value; }
    }

    private CalendarExtender _CalendarExtender1;
    protected virtual CalendarExtender CalendarExtender1
    {
        [DebuggerNonUserCode()]
        get { return _CalendarExtender1; }
        [MethodImpl(MethodImplOptions.Synchronized)]
        [DebuggerNonUserCode()]
        set { _CalendarExtender1 = value; }
    }

    private ImageButton _imgBFromButton;
    protected virtual ImageButton imgBFromButton
    {
        [DebuggerNonUserCode()]
        get { return _imgBFromButton; }
        [MethodImpl(MethodImplOptions.Synchronized)]
        [DebuggerNonUserCode()]
        set { _imgBFromButton = value; }
    }

    private RegularExpressionValidator _RegularExpressionValidator1;
    protected virtual RegularExpressionValidator RegularExpressionValidator1
    {
        [DebuggerNonUserCode()]
        get { return _RegularExpressionValidator1; }
        [MethodImpl(MethodImplOptions.Synchronized)]
        [DebuggerNonUserCode()]
        set { _RegularExpressionValidator1 = value; }
    }

    private RegularExpressionValidator _RegularExpressionValidator2;
    protected virtual RegularExpressionValidator RegularExpressionValidator2
    {
        [DebuggerNonUserCode()]
        get { return _RegularExpressionValidator2; }
        [MethodImpl(MethodImplOptions.Synchronized)]
        [DebuggerNonUserCode()]
        set { _RegularExpressionValidator2 = value; }
    }

    private TextBox _txtToDate;
    protected virtual TextBox txtToDate
    {
        [DebuggerNonUserCode()]
        get { return _txtToDate; }
        [MethodImpl(MethodImplOptions.Synchronized)]
        [DebuggerNonUserCode()]
        set { _txtToDate = value; }
    }

    private CalendarExtender _CalendarExtender2;
    protected virtual CalendarExtender CalendarExtender2
    {
        [DebuggerNonUserCode()]
        get { return _CalendarExtender2; }
        [MethodImpl(MethodImplOptions.Synchronized)]
        [DebuggerNonUserCode()]
        set { _CalendarExtender2 = value; }
    }

    private ImageButton _imgBToButton;
    protected virtual ImageButton imgBToButton
    {
        [DebuggerNonUserCode()]
        get { return _imgBToButton; }
        [MethodImpl(MethodImplOptions.Synchronized)]
        [DebuggerNonUserCode()]
        set { _imgBToButton = value; }
    }

    private RegularExpressionValidator _RegularExpressionValidator3;
    protected virtual RegularExpressionValidator RegularExpressionValidator3
    {
        [DebuggerNonUserCode()]
        get { return _RegularExpressionValidator3; }
        [MethodImpl(MethodImplOptions.Synchronized)]
        [DebuggerNonUserCode()]
        set { _RegularExpressionValidator3 = value; }
    }

    private RegularExpressionValidator _RegularExpressionValidator4;
    protected virtual RegularExpressionValidator RegularExpressionValidator4
    {
        [DebuggerNonUserCode()]
        get { return _RegularExpressionValidator4; }
        [MethodImpl(MethodImplOptions.Synchronized)]
        [DebuggerNonUserCode()]
        set { _RegularExpressionValidator4 = value; }
    }

    private System.Web.UI.HtmlControls.HtmlGenericControl _divDateSelection;
    protected virtual System.Web.UI.HtmlControls.HtmlGenericControl divDateSelection
    {
        [DebuggerNonUserCode()]
        get { return _divDateSelection; }
        [MethodImpl(MethodImplOptions.Synchronized)]
        [DebuggerNonUserCode()]
        set { _divDateSelection = value; }
    }

    private LinkButton _imgbtnPrint;
    protected virtual LinkButton imgbtnPrint
    {
        [DebuggerNonUserCode()]
        get { return _imgbtnPrint; }
        [MethodImpl(MethodImplOptions.Synchronized)]
        [DebuggerNonUserCode()]
        set
        {
            // The print link opens the report in a browser window through imgbtnPrint_Click.
            EventHandler obj = imgbtnPrint_Click;
            if (_imgbtnPrint != null)
            {
                _imgbtnPrint.Click -= obj;
            }
            _imgbtnPrint = value;
            if (_imgbtnPrint != null)
            {
                _imgbtnPrint.Click += obj;
            }
        }
    }

    private Button _btnexcel;
    protected virtual Button btnexcel
    {
        [DebuggerNonUserCode()]
        get { return _btnexcel; }
        [MethodImpl(MethodImplOptions.Synchronized)]
        [DebuggerNonUserCode()]
        set
        {
            // The Excel button runs btnexcel_Click, which picks the export routine from the
            // selected report's display text.
            EventHandler obj = btnexcel_Click;
            if (_btnexcel != null)
            {
                _btnexcel.Click -= obj;
            }
            _btnexcel = value;
            if (_btnexcel != null)
            {
                _btnexcel.Click += obj;
            }
        }
    }

    private LinkButton _btnReset;
    protected virtual LinkButton btnReset
    {
        [DebuggerNonUserCode()]
        get { return _btnReset; }
        [MethodImpl(MethodImplOptions.Synchronized)]
        [DebuggerNonUserCode()]
        set
        {
            // The reset link clears the variance filters. rbtnReportList_SelectedIndexChanged also
            // calls this handler directly.
            EventHandler obj = btnReset_Click;
            if (_btnReset != null)
            {
                _btnReset.Click -= obj;
            }
            _btnReset = value;
            if (_btnReset != null)
            {
                _btnReset.Click += obj;
            }
        }
    }

    private System.Web.UI.HtmlControls.HtmlGenericControl _Div1;
    protected virtual System.Web.UI.HtmlControls.HtmlGenericControl Div1
    {
        [DebuggerNonUserCode()]
        get { return _Div1; }
        [MethodImpl(MethodImplOptions.Synchronized)]
        [DebuggerNonUserCode()]
        set { _Div1 = value; }
    }

    private System.Web.UI.HtmlControls.HtmlGenericControl _divDetails;
    protected virtual System.Web.UI.HtmlControls.HtmlGenericControl divDetails
    {
        [DebuggerNonUserCode()]
        get { return _divDetails; }
        [MethodImpl(MethodImplOptions.Synchronized)]
        [DebuggerNonUserCode()]
        set { _divDetails = value; }
    }

    /// <summary>
    /// Holds the first ';' part of the selected node's value, with its span markup removed. The
    /// print handler passes it on as strSelectedItem for the variance reports.
    /// </summary>
    private HiddenField _hdSelectedItem;
    protected virtual HiddenField hdSelectedItem
    {
        [DebuggerNonUserCode()]
        get { return _hdSelectedItem; }
        [MethodImpl(MethodImplOptions.Synchronized)]
        [DebuggerNonUserCode()]
        set { _hdSelectedItem = value; }
    }

    /// <summary>
    /// Task number of the selected tree node. Every report path treats 0 as "whole project" and
    /// then builds the tree id from the project number instead of using hdTreeId.
    /// </summary>
    private HiddenField _hdTaskNo;
    protected virtual HiddenField hdTaskNo
    {
        [DebuggerNonUserCode()]
        get { return _hdTaskNo; }
        [MethodImpl(MethodImplOptions.Synchronized)]
        [DebuggerNonUserCode()]
        set { _hdTaskNo = value; }
    }

    private HiddenField _hdTaskName;
    protected virtual HiddenField hdTaskName
    {
        [DebuggerNonUserCode()]
        get { return _hdTaskName; }
        [MethodImpl(MethodImplOptions.Synchronized)]
        [DebuggerNonUserCode()]
        set { _hdTaskName = value; }
    }

    /// <summary>
    /// Tree id taken from the third ';' part of the selected node's value. It is sent as the
    /// Pattern or TreeID parameter whenever hdTaskNo is not 0.
    /// </summary>
    private HiddenField _hdTreeId;
    protected virtual HiddenField hdTreeId
    {
        [DebuggerNonUserCode()]
        get { return _hdTreeId; }
        [MethodImpl(MethodImplOptions.Synchronized)]
        [DebuggerNonUserCode()]
        set { _hdTreeId = value; }
    }

    /// <summary>
    /// Rewritten with the project's library number each time PopulateTreeview runs, including on
    /// node expansion.
    /// </summary>
    private HiddenField _hdLibno;
    protected virtual HiddenField hdLibno
    {
        [DebuggerNonUserCode()]
        get { return _hdLibno; }
        [MethodImpl(MethodImplOptions.Synchronized)]
        [DebuggerNonUserCode()]
        set { _hdLibno = value; }
    }

    private HiddenField _hdProjno;
    protected virtual HiddenField hdProjno
    {
        [DebuggerNonUserCode()]
        get { return _hdProjno; }
        [MethodImpl(MethodImplOptions.Synchronized)]
        [DebuggerNonUserCode()]
        set { _hdProjno = value; }
    }

    /// <summary>
    /// Receives the ValuePath of the most recently expanded tree node.
    /// </summary>
    private HiddenField _hdnNodeValuePath;
    protected virtual HiddenField hdnNodeValuePath
    {
        [DebuggerNonUserCode()]
        get { return _hdnNodeValuePath; }
        [MethodImpl(MethodImplOptions.Synchronized)]
        [DebuggerNonUserCode()]
        set { _hdnNodeValuePath = value; }
    }

    /// <summary>
    /// Its trimmed value is passed to the tree control on every expansion as the search node tree
    /// id.
    /// </summary>
    private HiddenField _hdnSearchNodeTreeID;
    protected virtual HiddenField hdnSearchNodeTreeID
    {
        [DebuggerNonUserCode()]
        get { return _hdnSearchNodeTreeID; }
        [MethodImpl(MethodImplOptions.Synchronized)]
        [DebuggerNonUserCode()]
        set { _hdnSearchNodeTreeID = value; }
    }

    /// <summary>
    /// Node text with its span markup removed. EngReportTitlestring reads it as the task name in
    /// report titles.
    /// </summary>
    private HiddenField _hdreporttitle;
    protected virtual HiddenField hdreporttitle
    {
        [DebuggerNonUserCode()]
        get { return _hdreporttitle; }
        [MethodImpl(MethodImplOptions.Synchronized)]
        [DebuggerNonUserCode()]
        set { _hdreporttitle = value; }
    }

    /// <summary>
    /// Tooltip of the selected node. It is passed to every Excel export as the task group or task
    /// name.
    /// </summary>
    private HiddenField _hdnselectedtaskgroup;
    protected virtual HiddenField hdnselectedtaskgroup
    {
        [DebuggerNonUserCode()]
        get { return _hdnselectedtaskgroup; }
        [MethodImpl(MethodImplOptions.Synchronized)]
        [DebuggerNonUserCode()]
        set { _hdnselectedtaskgroup = value; }
    }

    private UpdatePanel _uppnlTaskReport;
    protected virtual UpdatePanel uppnlTaskReport
    {
        [DebuggerNonUserCode()]
        get { return _uppnlTaskReport; }
        [MethodImpl(MethodImplOptions.Synchronized)]
        [DebuggerNonUserCode()]
        set { _uppnlTaskReport = value; }
    }

    /// <summary>
    /// Created in the constructor and reused by GetLibraryNoForProject and PopulateTreeview for
    /// every tree load on this request.
    /// </summary>
    private BusinessLogicLayer.TaskBL objTaskBL;

    /// <summary>
    /// These values equal report-list values that the print and export handlers test as literals in
    /// their variance branches.
    /// </summary>
    private enum ReportOptions : int
    {
        TaskVariance = 13,
        TaskVarianceSummary = 14,
        MatLabVariance = 15,
    }

    #region "Constructors and Destructors"

    /// <summary>
    /// Runs before any page event, so the Load handler is attached and objTaskBL exists before Load
    /// or any control event reaches the tree code.
    /// </summary>
    public EngineeringReports() :
        base()
    {
        this.Load += EngineeringReports_Load;

        objTaskBL = new TaskBL();

    }
    #endregion "Constructors and Destructors"

    /// <summary>
    /// The session check runs on every request, postbacks included. Only the first GET fills the
    /// project list and the default dates; later postbacks keep control state from view state.
    /// </summary>
    protected void EngineeringReports_Load(object sender, EventArgs e)
    {
        // Logout happens only when all three of user name, role id and role name are missing or
        // blank; if any one of them has text, the page carries on. The VB operators | and & do not
        // short-circuit, so every operand is evaluated each time.
        if ((Session["username"] == null | "".Equals(Strings.Trim(Conversions.ToString(Session["username"])))) & (Session["RoleId"] == null | "".Equals(Strings.Trim(Conversions.ToString(Session["RoleId"])))) & (Session["RoleName"] == null | "".Equals(Strings.Trim(Conversions.ToString(Session["RoleName"])))))
        {
            Services.Logout(false);
        }
        else
        {
            try
            {
                if (!IsPostBack)
                {
                    GetProjectList();
                    // Both default dates are today's date, turned into text by the VB conversion
                    // rules of the current culture.
                    txtFromDate.Text = Conversions.ToString(System.DateTime.Now.Date);
                    txtToDate.Text = Conversions.ToString(System.DateTime.Now.Date);
                }
            }
            catch (Exception ex)
            {
                // Setup failures are reported through ExceptionHandler with the user name and the
                // CurrentProject session value appended, so the message shows in lblMessage
                // instead of an error page.
                Exception excep = ex;
                System.Text.StringBuilder addExString = new System.Text.StringBuilder();
                addExString.Append("User=" + Session["username"]);
                addExString.Append("; CurrentProject=" + Session["CurrentProject"]);
                ExceptionHandler(excep, addExString.ToString());
            }
        }
    }

    //procedure to fill diffrents categories in drop down list on basis of their library nos
    private void GetCategoryList()
    {
        // This method builds its own TaskBL instead of using objTaskBL; only its library-number
        // lookup is used here.
        BusinessLogicLayer.TaskBL objProjectTaskBL = new BusinessLogicLayer.TaskBL();
        ReportBL objBl = new ReportBL();
        DataTable objDt = new DataTable();
        int libno = 0;
        // Nothing is loaded unless the project value is above zero, so choosing the placeholder
        // leaves the category list as it was.
        if (Conversions.ToDouble(ddlProjectList.SelectedItem.Value) > 0)
        {
            // Categories are keyed by library, so the project is first mapped to its library
            // number under the session GUID.
            libno = objProjectTaskBL.GetLibraryNoForProject(Conversions.ToInteger(ddlProjectList.SelectedItem.Value), SessionManager.GUID);
            objDt = objBl.GetCategoryListLibraryWise(libno);
            // If no categories come back, ddlCategory keeps whatever items it had before, and no
            // blank item is added.
            if (objDt.Rows.Count > 0)
            {
                ddlCategory.DataSource = objDt;
                ddlCategory.DataTextField = objDt.Columns["Category_Name"].ToString();
                ddlCategory.DataValueField = objDt.Columns["Category_Code"].ToString();
                ddlCategory.DataBind();
                // fill blank item at the top in dropdownlist
                ListItem objLI = new ListItem();
                objLI.Text = "";
                objLI.Value = Conversions.ToString(Constants.DEFAULT_DROPDOWN_VALUE);
                // The blank item goes in after DataBind because DataBind replaces the whole item
                // list. It has to exist for btnReset_Click to select the placeholder value.
                ddlCategory.Items.Insert(0, objLI);
            }
        }
    }

    private void GetProjectList()
    {
        BusinessLogicLayer.ProjectBL objpl = new BusinessLogicLayer.ProjectBL();
        DataTable objdt = new DataTable();
        // The list is filtered by the user id in session, so Session["UserId"] must be set before
        // the first GET reaches this call.
        objdt = objpl.GetProjectList("", SessionManager.GUID, Session["UserId"].ToString());
        if (objdt.Rows.Count > 0)
        {
            ddlProjectList.DataSource = objdt;
            ddlProjectList.DataValueField = objdt.Columns["ProjNo"].ToString();
            ddlProjectList.DataTextField = objdt.Columns["ProjNM"].ToString();
            ddlProjectList.DataBind();
            //fill blank item at the top in dropdown list
            ListItem objLI = new ListItem();
            objLI.Text = "--Select project--";
            objLI.Value = Conversions.ToString(Constants.DEFAULT_DROPDOWN_VALUE);
            // The placeholder is inserted at index 0 after binding. Its value is the one
            // imgbtnPrint_Click rejects with "Please select the project".
            ddlProjectList.Items.Insert(0, objLI);
        }
    }

    /// <summary>
    /// Making Report
    /// </summary>
    protected void imgbtnPrint_Click(object sender, EventArgs e)
    {

        // URLMessage encrypts the query strings sent to the external reporting URL.
        URLMessage objUrlMessage;
        try
        {
            objUrlMessage = new URLMessage();
            string scriptString = "";
            // An empty or all-blank built-up area is sent as "0". For example "   " becomes "0",
            // and " 1200 " becomes "1200" after trimming.
            string strBuiltUpArea = Conversions.ToString(Interaction.IIf(Operators.CompareString(txtBuiltUpArea.Text.Trim(), "", false) == 0, "0", txtBuiltUpArea.Text.Trim()));
            Dictionary<string, object> dictUrlParams = new Dictionary<string, object>();
            // Any message from an earlier postback is cleared first, so only this click's
            // validation or error text is shown.
            lblMessage.Visible = false;
            lblMessage.InnerText = "";
            BusinessLogicLayer.ReportBL objrep = new BusinessLogicLayer.ReportBL();
            if (Conversions.ToDouble(ddlProjectList.SelectedItem.Value) == Constants.DEFAULT_DROPDOWN_VALUE)
            {
                lblMessage.Visible = true;
                lblMessage.InnerText = "Please select the project";
                return;
            }
            int ischecked = 0;
            // Only checks whether any report is chosen; ischecked is reused further down to hold
            // the report id in the variance branch.
            foreach (ListItem item in rbtnReportList.Items)
            {
                if (item.Selected)
                    ischecked = 1;
            }
            if ((ischecked == 0))
            {
                lblMessage.Visible = true;
                lblMessage.InnerText = "Please select the report";
                return;
            }

            string strTreeId = "";

            // With no task selected the tree id is the project number plus a dot (project 25 gives
            // "25."); otherwise it is the tree id stored when the node was selected.
            if (Conversions.ToDouble(hdTaskNo.Value) == 0)
            {
                strTreeId = ddlProjectList.SelectedItem.Value + ".";
            }
            else
            {
                strTreeId = hdTreeId.Value;
            }

            // Report 7 first updates the project's estimated cost, so the report reads the
            // refreshed figures.
            if (Conversions.ToDouble(rbtnReportList.SelectedItem.Value) == 7)
                objrep.UpdateEstimatedCost(Conversions.ToInteger(ddlProjectList.SelectedItem.Value));

            // Reports 9 to 12 need the built-up area and use the BuiltUpReports file name.
            if (Conversions.ToDouble(rbtnReportList.SelectedValue) == 9 | Conversions.ToDouble(rbtnReportList.SelectedValue) == 10 | Conversions.ToDouble(rbtnReportList.SelectedValue) == 11 | Conversions.ToDouble(rbtnReportList.SelectedValue) == 12)
            {
                string strFileName = "BuiltUpReports";
                // The flag is read with Convert.ToBoolean, which gives false for a missing key, so
                // a missing setting falls back to the local ReportViewer.aspx path.
                if (System.Convert.ToBoolean(ConfigurationManager.AppSettings["IsExeceedReportLimit"]))
                {

                    // All parameters, including the session GUID, are joined into one key=value
                    // string and encrypted as a whole, then appended to the configured
                    // ReportingUrl.
                    string EnCrystalreportUrlparams = objUrlMessage.Encrypt("GUID=" + Conversions.ToString(SessionManager.GUID) + "&TreeID=" + strTreeId + "&FileName=" + strFileName + "&ProjectNo=" + ddlProjectList.SelectedItem.Value + "&ReportId=" + rbtnReportList.SelectedItem.Value + "&BuiltUpArea=" + strBuiltUpArea + "&TaskName=" + hdTaskName.Value.Trim());
                    string CrystalReportURL = System.Configuration.ConfigurationManager.AppSettings["ReportingUrl"].ToString();
                    string CompleteCrystalURL = CrystalReportURL + EnCrystalreportUrlparams;

                    scriptString = OpenReportWindowScript(CompleteCrystalURL);
                }
                else
                {
                    // The local path carries the same parameters unencrypted and without the GUID.
                    scriptString = OpenReportWindowScript("../ReportViewer.aspx?TreeID=" + strTreeId + "&FileName=" + strFileName + "&ProjectNo=" + ddlProjectList.SelectedItem.Value + "&ReportId=" + rbtnReportList.SelectedItem.Value + "&BuiltUpArea=" + strBuiltUpArea+ "&TaskName=" + hdTaskName.Value.Trim() + " ");
                }
                // The three-argument ClientScript overload adds no script tags of its own, which
                // is why OpenReportWindowScript returns a complete script element.
                this.Page.ClientScript.RegisterStartupScript(this.GetType(), "r", scriptString);
            }
            else if (Conversions.ToDouble(rbtnReportList.SelectedValue) == 13 | Conversions.ToDouble(rbtnReportList.SelectedValue) == 14 | Conversions.ToDouble(rbtnReportList.SelectedValue) == 15 | Conversions.ToDouble(rbtnReportList.SelectedValue) == 16)
            {
                //Task category variance for level-2 
                string strStatusIds = "";
                // These defaults apply when Apply is unchecked: date type 0, the wide fixed date
                // range and no status filter.
                int intDateType = 0;
                string TaskFromDate = "01/01/1900", TaskTODate = "01/01/2099";
                // The title is built before the insert below and is sent only in the encrypted
                // URL, and only when Apply is checked.
                string strReportTitle = VarianceReportTitlestring();
                if (chkApply.Checked)
                {
                    intDateType = Conversions.ToInteger(ddlDateType.SelectedItem.Value);
                    // The text is parsed to a DateTime and turned back into text, so a date that
                    // does not parse throws here and ends up in ExceptionHandler.
                    // Conversions.ToDate parses it again for the insert.
                    TaskFromDate = Conversions.ToString(System.Convert.ToDateTime(txtFromDate_TaskVar.Text.Trim()));
                    TaskTODate = Conversions.ToString(System.Convert.ToDateTime(txtToDate_TaskVar.Text.Trim()));
                    // Selected status values are joined with a trailing comma. For example, with
                    // "4" and "1,2,3" selected the string is "4,1,2,3,".
                    for (int i = 0; i <= chklistStatus.Items.Count - 1; i++)
                    {
                        if (chklistStatus.Items[i].Selected)
                            strStatusIds = strStatusIds + chklistStatus.Items[i].Value + ",";
                    }
                }
                // From here on ischecked holds the report id (13 to 16) and is sent as ReportId.
                ischecked = Conversions.ToInteger(rbtnReportList.SelectedValue);
                DataTable dtTaskName = new DataTable();
                string strtaskname = "";
                // The task name is the first column of the first row returned for hdTaskNo. With
                // no row it stays empty.
                dtTaskName = objrep.GetTaskName(System.Convert.ToInt32(hdTaskNo.Value));

                if (dtTaskName.Rows.Count > 0)
                {
                    strtaskname = Conversions.ToString(dtTaskName.Rows[0][0]);
                }
                int intShowBasic;
                if (chkShowBasic.Checked)
                    {
                        intShowBasic = 1;
                    }
                else
                    {
                        intShowBasic = 0;
                    }

                int selectedCategory;
                // Reports 13 and 14 pass 0 as the third argument and send the chosen category.
                // Reports 15 and 16 pass 1 and send category 0. The same split is used in
                // btnexcel_Click.
                if (Conversions.ToDouble(rbtnReportList.SelectedValue) == 13 | Conversions.ToDouble(rbtnReportList.SelectedValue) == 14)
                {
                    // The variance rows are inserted under the session GUID before the report
                    // window opens, with the user name, company name, filters and the show-basic
                    // flag.
                    objrep.TaskVaraince_Insert(Conversions.ToInteger(hdTaskNo.Value), Conversions.ToString(Session["username"]), 0, Conversions.ToInteger(ddlProjectList.SelectedItem.Value), Conversions.ToString(Session["compname"]), strStatusIds, intDateType, Conversions.ToDate(TaskFromDate), Conversions.ToDate(TaskTODate), SessionManager.GUID, intShowBasic);
                    selectedCategory = Conversions.ToInteger(ddlCategory.SelectedItem.Value);
                }
                else
                {
                    objrep.TaskVaraince_Insert(Conversions.ToInteger(hdTaskNo.Value), Conversions.ToString(Session["username"]), 1, Conversions.ToInteger(ddlProjectList.SelectedItem.Value), Conversions.ToString(Session["compname"]), strStatusIds, intDateType, Conversions.ToDate(TaskFromDate), Conversions.ToDate(TaskTODate), SessionManager.GUID, intShowBasic);
                    selectedCategory = 0;
                }
                string strCompanyName = Session["CompName"].ToString();

                //send report generating paramater into guid
                string strFileName = "VarianceReport";
                string scriptString1;


                if (System.Convert.ToBoolean(ConfigurationManager.AppSettings["IsExeceedReportLimit"]))
                {
                    // The two encrypted strings differ only by the sbreporttitle parameter, which
                    // is added when Apply is checked. Several keys are followed by a space after
                    // '=', and that space becomes part of the value.
                    string EnCrystalreportUrlparams;

                    //performing operation when apply checkbox is checked.
                    if (chkApply.Checked)
                        EnCrystalreportUrlparams = objUrlMessage.Encrypt("GUID=" + Conversions.ToString(SessionManager.GUID) + "&hostname=" + strCompanyName + "&FileName=" + strFileName + "&ProjectNo=" + ddlProjectList.SelectedItem.Value + "&ReportId=" + Conversions.ToString(ischecked) + "&login_name=" + Session["username"] + "&Taskno=" + hdTaskNo.Value + "&ProjectName=" + ddlProjectList.SelectedItem.Text.Trim() + "&SelectedCategory=" + selectedCategory + "&strSelectedItem= " + hdSelectedItem.Value + "&strTaskName= " + strtaskname + "&sbreporttitle= " + strReportTitle);
                    else
                        EnCrystalreportUrlparams = objUrlMessage.Encrypt("GUID=" + Conversions.ToString(SessionManager.GUID) + "&hostname=" + strCompanyName + "&FileName=" + strFileName + "&ProjectNo=" + ddlProjectList.SelectedItem.Value + "&ReportId=" + Conversions.ToString(ischecked) + "&login_name=" + Session["username"] + "&Taskno=" + hdTaskNo.Value + "&ProjectName=" + ddlProjectList.SelectedItem.Text.Trim() + "&SelectedCategory=" + selectedCategory + "&strSelectedItem= " + hdSelectedItem.Value + "&strTaskName= " + strtaskname);
                    string CrystalReportURL = System.Configuration.ConfigurationManager.AppSettings["ReportingUrl"].ToString();
                    string CompleteCrystalURL = CrystalReportURL + EnCrystalreportUrlparams;
                    scriptString1 = OpenReportWindowScript(CompleteCrystalURL);

                }
                else
                {
                    // The local variance URL has no GUID and no title parameter.
                    scriptString1 = OpenReportWindowScript("../ReportViewer.aspx?hostname=" + strCompanyName + "&FileName=" + strFileName + "&ProjectNo=" + ddlProjectList.SelectedItem.Value + "&ReportId=" + Conversions.ToString(ischecked) + "&login_name=" + Session["username"] + "&Taskno=" + hdTaskNo.Value + "&ProjectName=" + ddlProjectList.SelectedItem.Text.Trim() + "&SelectedCategory=" + selectedCategory + "&strSelectedItem= " + hdSelectedItem.Value + "&strTaskName= " + strtaskname + " ");
                }

                this.Page.ClientScript.RegisterStartupScript(this.GetType(), "r", scriptString1);
            }
            else
            {
                //send report generating paramater into guid
                string strFileName = "EngineeringReports";
                // The remaining reports (1 to 8 and any other value) use the EngineeringReports
                // file name.
                string strrdStartEnd = "";
                string scriptString1;
                string EncryptedUrlStr = "";
                string crystalReportURL = "";
                string completeCrystalURL = "";
                string reportTitlestring = "";
                string ischecked1;
                string ddlstatustypetext;

                // SelectedValue gives the value of the first selected status item. "4" maps to
                // "start", "5" to "end", and anything else, including no selection, to "nonstart".
                if (Operators.CompareString(chklistStatus.SelectedValue, "4", false) == 0)
                    strrdStartEnd = "start";
                else if (Operators.CompareString(chklistStatus.SelectedValue, "5", false) == 0)
                    strrdStartEnd = "end";
                else
                    strrdStartEnd = "nonstart";
                // Always built here, but only sent in the encrypted URL for reports 1 to 8.
                reportTitlestring = EngReportTitlestring();


                if (System.Convert.ToBoolean(ConfigurationManager.AppSettings["IsExeceedReportLimit"]))
                {
                    // Only reports 1 to 8 get the filter parameters; any other value gets just the
                    // project, file name, pattern and report id.
                    if (Conversions.ToDouble(rbtnReportList.SelectedValue) == 1 | Conversions.ToDouble(rbtnReportList.SelectedValue) == 2 | Conversions.ToDouble(rbtnReportList.SelectedValue) == 3 | Conversions.ToDouble(rbtnReportList.SelectedValue) == 4 | Conversions.ToDouble(rbtnReportList.SelectedValue) == 5 | Conversions.ToDouble(rbtnReportList.SelectedValue) == 6 | Conversions.ToDouble(rbtnReportList.SelectedValue) == 7 | Conversions.ToDouble(rbtnReportList.SelectedValue) == 8)
                    {
                        // With Apply unchecked the from-date is the fixed lower bound, but the
                        // to-date is still taken from txtToDate_TaskVar, which holds whatever the
                        // reset or Apply handlers last put there.
                        if (!chkApply.Checked)
                        {
                            ischecked1 = "0";
                            string strFromDate = "01/01/1900";
                            EncryptedUrlStr = objUrlMessage.Encrypt("GUID=" + Conversions.ToString(SessionManager.GUID) + "&Projectno=" + ddlProjectList.SelectedItem.Value + "&FileName=" + strFileName + "&Pattern=" + strTreeId + "&ReportId=" + rbtnReportList.SelectedItem.Value + "&RdstartEnd=" + strrdStartEnd + "&FromDate=" + strFromDate + "&ToDate=" + txtToDate_TaskVar.Text + "&ReportTitleString=" + reportTitlestring + "&ischecked=" + ischecked1);
                        }
                        else
                        {

                            // The date type is sent by its display text, not its id as in the
                            // variance branch.
                            ischecked1 = "1";
                            ddlstatustypetext = ddlDateType.SelectedItem.Text;
                            string strStatusList = "";
                            List<string> items = new List<string>();
                            // The grouped value "1,2,3" is expanded into three ids and the list is
                            // joined with no trailing comma. For example, "4" and "1,2,3" selected
                            // in list order give "4,1,2,3".
                            foreach (ListItem cb in chklistStatus.Items)
                            {
                                if (cb.Selected)
                                {
                                    if (Operators.CompareString(cb.Value, "4", false) == 0)
                                        items.Add("4");
                                    if (Operators.CompareString(cb.Value, "5", false) == 0)
                                        items.Add("5");
                                    if (Operators.CompareString(cb.Value, "1,2,3", false) == 0)
                                    {
                                        items.Add("1");
                                        items.Add("2");
                                        items.Add("3");
                                    }
                                }
                            }

                            strStatusList = string.Join(",", items.ToArray());

                            EncryptedUrlStr = objUrlMessage.Encrypt("GUID=" + Conversions.ToString(SessionManager.GUID) + "&Projectno=" + ddlProjectList.SelectedItem.Value + "&FileName=" + strFileName + "&Pattern=" + strTreeId + "&ReportId=" + rbtnReportList.SelectedItem.Value + "&RdstartEnd=" + strrdStartEnd + "&FromDate=" + txtFromDate_TaskVar.Text + "&ToDate=" + txtToDate_TaskVar.Text + "&ReportTitleString=" + reportTitlestring + "&ischecked=" + ischecked1 + "&ddltype=" + ddlstatustypetext + "&rdstatusstr=" + strStatusList);

                        }

                    }
                    else
                    {

                        // Reports outside 1 to 8 are sent with only the project, file name,
                        // pattern and report id.
                        EncryptedUrlStr = objUrlMessage.Encrypt("GUID=" + Conversions.ToString(SessionManager.GUID) + "&Projectno=" + ddlProjectList.SelectedItem.Value + "&FileName=" + strFileName + "&Pattern=" + strTreeId + "&ReportId=" + rbtnReportList.SelectedItem.Value);

                    }
                    crystalReportURL = System.Configuration.ConfigurationManager.AppSettings["ReportingUrl"].ToString();
                    completeCrystalURL = crystalReportURL + EncryptedUrlStr;

                    scriptString1 = OpenReportWindowScript(completeCrystalURL);
                }
                else
                {
                    //for local testing
                    if (Conversions.ToDouble(rbtnReportList.SelectedValue) == 1 | Conversions.ToDouble(rbtnReportList.SelectedValue) == 2 | Conversions.ToDouble(rbtnReportList.SelectedValue) == 3 | Conversions.ToDouble(rbtnReportList.SelectedValue) == 4 | Conversions.ToDouble(rbtnReportList.SelectedValue) == 5 | Conversions.ToDouble(rbtnReportList.SelectedValue) == 6 | Conversions.ToDouble(rbtnReportList.SelectedValue) == 7 | Conversions.ToDouble(rbtnReportList.SelectedValue) == 8)
                    {
                        if (!chkApply.Checked)
                        {
                            string strFromDate = "01/01/1900";
                            // The local path sends the dates and the start/end flag without the
                            // title, the Apply flag or the status list.
                            scriptString1 = OpenReportWindowScript("../ReportViewer.aspx?Projectno=" + ddlProjectList.SelectedItem.Value + "&FileName=" + strFileName + "&Pattern=" + strTreeId + "&ReportId=" + rbtnReportList.SelectedItem.Value + "&RdstartEnd=" + strrdStartEnd + "&FromDate=" + strFromDate + "&ToDate=" + txtToDate_TaskVar.Text + " ");

                        }
                        else
                        {
                            scriptString1 = OpenReportWindowScript("../ReportViewer.aspx?Projectno=" + ddlProjectList.SelectedItem.Value + "&FileName=" + strFileName + "&Pattern=" + strTreeId + "&ReportId=" + rbtnReportList.SelectedItem.Value + "&RdstartEnd=" + strrdStartEnd + "&FromDate=" + txtFromDate_TaskVar.Text + "&ToDate=" + txtToDate_TaskVar.Text + " ");
                        }
                    }
                    else
                    {
                        scriptString1 = OpenReportWindowScript("../ReportViewer.aspx?Projectno=" + ddlProjectList.SelectedItem.Value + "&FileName=" + strFileName + "&Pattern=" + strTreeId + "&ReportId=" + rbtnReportList.SelectedItem.Value + " ");

                    }

                }
                this.Page.ClientScript.RegisterStartupScript(this.GetType(), "r", scriptString1);
            }
            //this code is added for refresh tab Panel
            System.Web.UI.ScriptManager.RegisterStartupScript(this.Page, this.Page.GetType(), "pageLoad", "pageLoadSearch();", true);
        }
        catch (System.Threading.ThreadAbortException abortexp)
        { }
        catch (Exception ex)
        {
            // Any other exception is shown through ExceptionHandler with the user and current
            // project appended; ThreadAbortException is caught separately and dropped before this
            // point.
            Exception excep = ex;
            System.Text.StringBuilder addExString = new System.Text.StringBuilder();
            addExString.Append("User=" + Session["username"]);
            addExString.Append("; CurrentProject=" + Session["CurrentProject"]);
            ExceptionHandler(excep, addExString.ToString());
        }
    }

    //procedure to reset the controls for variance reports
    protected void btnReset_Click(object sender, EventArgs e)
    {
        // Puts the variance filters back into their unchecked state: all filter controls are
        // disabled, the date types are cleared and both dates are reset to today.
        chkApply.Checked = false;
        lblDateType.Enabled = false;
        ddlDateType.Enabled = false;
        lblStatus.Enabled = false;
        chklistStatus.Enabled = false;
        lblFromDate.Enabled = false;
        txtFromDate_TaskVar.Enabled = false;
        lblToDate.Enabled = false;
        txtToDate_TaskVar.Enabled = false;
        // The date types are cleared because chkApply_CheckedChanged loads a different set for
        // each report family, and the old set must not survive a report change.
        ddlDateType.Items.Clear();
        txtFromDate_TaskVar.Text = Conversions.ToString(System.DateTime.Today);
        txtToDate_TaskVar.Text = Conversions.ToString(System.DateTime.Today);
        // Setting SelectedValue needs the placeholder item to be in ddlCategory. GetCategoryList
        // adds it only when categories were found for the project.
        ddlCategory.SelectedValue = Conversions.ToString(Constants.DEFAULT_DROPDOWN_VALUE);
    }

    protected void ddlProjectList_SelectedIndexChanged(object sender, EventArgs e)
    {
        // The tree is rebuilt for the new project before the value is checked, so choosing the
        // placeholder also loads the tree with the placeholder's value as the project number.
        PopulateTreeview(Conversions.ToInteger(ddlProjectList.SelectedItem.Value));
        if (Conversions.ToDouble(ddlProjectList.SelectedValue) > 0)
        {
            // For a real project the details panel is shown, the built-up area resets to 0 and the
            // categories are reloaded for the project's library.
            divDetails.Visible = true;
            txtBuiltUpArea.Text = Conversions.ToString(0);
            GetCategoryList();
        }
        else
        {
            divDetails.Visible = false;
        }
        // The label falls back to "All" because a freshly loaded tree has no selected node.
        lblTaskDetails.Text = "All";

    }

    private int GetLibraryNoForProject(int intProjectNo)
    {
        // The lookup runs under the session GUID; PopulateTreeview calls it on every load and
        // expansion.
        return objTaskBL.GetLibraryNoForProject(intProjectNo, SessionManager.GUID);
    }

    private void PopulateTreeview(int intProjectNo, TreeNode objParentNode = null, int intParentNodeNo = 0, string strSearchNodeTreeID = "-1")
    {
        // The library number is looked up on every call, expansions included, because the material
        // and labour branches need it.
        int intLibraryNo = GetLibraryNoForProject(intProjectNo);
        hdLibno.Value = Conversions.ToString(intLibraryNo);
        // A null parent means a fresh load: the top-level tasks for intParentNodeNo (0 by default)
        // are handed to the tree control.
        if (objParentNode == null)
        {
            //Populate level 1 nodes
            List<ProjectTask> objTaskList = null;
            objTaskList = objTaskBL.GetTaskListFromTaskTbl(intProjectNo, intParentNodeNo);
            tvw.PopulateHighriseEngineeringTreeview(UserControls_UCHighriseEngineeringTreeview_ContextMenu.TreeviewType.PrjTask, objTaskList, "~\\Images\\Task-group.png", "~\\Images\\Task-Tentative.png", objParentNode, strSearchNodeTreeID.Trim());

        }
        else
        {
            //Populate child nodes when the parent node is expanded
            string[] nodes = objParentNode.Value.Split(';');
            // A node value is expected to hold at least three ';'-separated parts: a node-type
            // number, a numeric id and a text part. For example, a value whose middle part is "42"
            // gives intNodeValue 42.
            int intNodeValue = System.Convert.ToInt32(nodes[1]);
            HighriseTreeView.enumNodeTypes eNodeType = (HighriseTreeView.enumNodeTypes)System.Convert.ToInt32(nodes[0]);
            string strTypeText = nodes[2].Trim();
            // Node types without a case here add no children when expanded.
            switch (eNodeType)
            {
                // Task and task-group nodes load child tasks by intParentNodeNo, which comes from
                // the expand event, not by the id parsed from the node value.
                case HighriseTreeView.enumNodeTypes.PrjTask:
                case HighriseTreeView.enumNodeTypes.TaskGroup:
                    {
                        List<ProjectTask> objTaskList = null;
                        objTaskList = objTaskBL.GetTaskListFromTaskTbl(intProjectNo, intParentNodeNo);
                        tvw.PopulateHighriseEngineeringTreeview(UserControls_UCHighriseEngineeringTreeview_ContextMenu.TreeviewType.PrjTask, objTaskList, "~\\Images\\Task-group.png", "~\\Images\\Task-Tentative.png", objParentNode, strSearchNodeTreeID.Trim());
                        break;
                    }

                // Requirement nodes load their children by the node's numeric id together with the
                // project's library number; each type gets its own group and leaf icons.
                case HighriseTreeView.enumNodeTypes.MaterialRequirement:
                    {
                        List<MaterialLibrary> objMaterialReqList = null;
                        objMaterialReqList = objTaskBL.GetMaterialRequirementForTaskAndLibrary(intNodeValue, intLibraryNo);
                        tvw.PopulateHighriseEngineeringTreeview(UserControls_UCHighriseEngineeringTreeview_ContextMenu.TreeviewType.MaterialLibrary, objMaterialReqList, "~\\Images\\Material-Group.png", "~\\Images\\Material.png", objParentNode, strSearchNodeTreeID.Trim());
                        break;
                    }

                case HighriseTreeView.enumNodeTypes.LabourRequirement:
                    {
                        List<Labour> objLabourReqList = null;
                        objLabourReqList = objTaskBL.GetLabourRequirementForTaskAndLibrary(intNodeValue, intLibraryNo);
                        tvw.PopulateHighriseEngineeringTreeview(UserControls_UCHighriseEngineeringTreeview_ContextMenu.TreeviewType.Labour, objLabourReqList, "~\\Images\\labour-Group.png", "~\\Images\\Labour.png", objParentNode, strSearchNodeTreeID.Trim());
                        break;
                    }

                case HighriseTreeView.enumNodeTypes.EquipmentRequirement:
                    {
                        List<EquipmentLibrary> objEquipmentReqList = null;
                        objEquipmentReqList = objTaskBL.GetEquipmentRequirementForTaskAndLibrary(intNodeValue, intLibraryNo);
                        tvw.PopulateHighriseEngineeringTreeview(UserControls_UCHighriseEngineeringTreeview_ContextMenu.TreeviewType.EquipmentLibrary, objEquipmentReqList, "~\\Images\\Equipments-Group.png", "~\\Images\\Equipments.png", objParentNode, strSearchNodeTreeID.Trim());
                        break;
                    }

                // Quality-check requirements are looked up by the node id alone, without the
                // library number.
                case HighriseTreeView.enumNodeTypes.QCRequirement:
                    {
                        List<QualityCheck> objQCReqList = null;
                        objQCReqList = objTaskBL.GetQCRequirementForTask(intNodeValue);
                        tvw.PopulateHighriseEngineeringTreeview(UserControls_UCHighriseEngineeringTreeview_ContextMenu.TreeviewType.QualityCheck, objQCReqList, "~\\Images\\quality-check-group.png", "~\\Images\\quality-check.png", objParentNode, strSearchNodeTreeID.Trim());
                        break;
                    }

                // For work-order nodes the third value part is split on '_': the first piece is
                // the labour id and the third is the task number, and the second piece is not
                // read. For example, "7_x_42" gives labour 7 and task 42.
                case HighriseTreeView.enumNodeTypes.LabourWorkOrder:
                    {
                        string[] strNodeValue = nodes[2].Split('_');
                        int intLabourId = Conversions.ToInteger(strNodeValue[0]);
                        int intTaskno = Conversions.ToInteger(strNodeValue[2]);
                        List<WorkOrder> objWorkOrderList = null;
                        objWorkOrderList = objTaskBL.GetWorkOrdersForTaskAndLabour(intLabourId, intTaskno);
                        tvw.PopulateHighriseEngineeringTreeview(UserControls_UCHighriseEngineeringTreeview_ContextMenu.TreeviewType.LabourWorkOrder, objWorkOrderList, "", "", objParentNode, strSearchNodeTreeID.Trim());
                        break;
                    }

                // Requisition nodes use the same '_' layout as work-order nodes, with the material
                // id in the first piece and the task number in the third.
                case HighriseTreeView.enumNodeTypes.MaterialRequisition:
                    {
                        string[] strNodeValue = nodes[2].Split('_');
                        int intMaterialId = Conversions.ToInteger(strNodeValue[0]);
                        int intTaskno = Conversions.ToInteger(strNodeValue[2]);
                        List<Requisition> objRequisitionList = null;
                        objRequisitionList = objTaskBL.GetRequisitionsForTaskAndMaterial(intMaterialId, intTaskno);
                        tvw.PopulateHighriseEngineeringTreeview(UserControls_UCHighriseEngineeringTreeview_ContextMenu.TreeviewType.MaterialRequisition, objRequisitionList, "", "", objParentNode, strSearchNodeTreeID.Trim());
                        break;
                    }
            }

        }
    }

    protected void tvw_TreeNode_Expand(TreeNode objParentNode, int intParentNodeNo)
    {
        try
        {
            // The expanded node's ValuePath is kept in a hidden field for the client.
            hdnNodeValuePath.Value = objParentNode.ValuePath;
            // The project number stays 1 when nothing is selected or the placeholder is selected.
            int intProjectNo = 1; ;
            if (ddlProjectList.SelectedItem != null)
            {

                if (Conversions.ToDouble(ddlProjectList.SelectedItem.Value) != Constants.DEFAULT_DROPDOWN_VALUE)
                    intProjectNo = System.Convert.ToInt32(ddlProjectList.SelectedItem.Value);
                else
                    intProjectNo = 1;
            }
            
            PopulateTreeview(intProjectNo, objParentNode, intParentNodeNo, hdnSearchNodeTreeID.Value.Trim());
        }

        catch (Exception ex)
        {
            Exception excep = ex;
            System.Text.StringBuilder addExString = new System.Text.StringBuilder();
            addExString.Append("User=" + Session["username"]);
        }
    }

    /// <summary>
    /// Copies the selected node's identity into the hidden fields that the print and export
    /// handlers read on later postbacks.
    /// </summary>
    protected void TreeNodeSelected(TreeNode objSelectedNode)
    {
        // If objSelectedNode is null, nodes stays null, the read of nodes[0] below throws, and the
        // catch reports the error through ExceptionHandler.
        string[] nodes = default;

        try
        {
            if (objSelectedNode != null)
            {
                // The parts are read by position: [0] is the first part, [1] the task number and
                // [2] the tree id. A value with fewer than three parts throws.
                nodes = objSelectedNode.Value.Split(';');
                // The tooltip is stored twice: as the task group passed to the Excel exports and
                // as the task name sent by the built-up print URLs.
                hdnselectedtaskgroup.Value = objSelectedNode.ToolTip;
                // Parsing and reformatting normalises the number, so "042" is stored as "42"; text
                // that is not an integer throws.
                hdTaskNo.Value = Conversions.ToString(System.Convert.ToInt32(nodes[1]));
                hdTreeId.Value = nodes[2];
                // Only these exact span strings are removed, so other markup in the first part
                // stays in hdSelectedItem.
                nodes[0] = nodes[0].Replace("<span class='con' style='color:#2006C9!important' >", "");
                nodes[0] = nodes[0].Replace("<span class='sel' style='color:#0099FF!important' >", "");
                nodes[0] = nodes[0].Replace("</span>", "");
                hdTaskName.Value = objSelectedNode.ToolTip;
                string strNodeText;
                string strTypeText;
                // The node text has the same spans removed before it is shown as the selected-task
                // label.
                strNodeText = objSelectedNode.Text;
                strNodeText = strNodeText.Replace("<span class='con' style='color:#2006C9!important' >", "");
                strNodeText = strNodeText.Replace("<span class='sel' style='color:#0099FF!important' >", "");
                strNodeText = strNodeText.Replace("</span>", "");
                lblTaskDetails.Text = strNodeText;
                // A third span opener is removed with a binary (case-sensitive) comparison, and
                // the result becomes the task name used in report titles.
                strTypeText = Strings.Replace(strNodeText, "<span class='con conNode' >", "", 1, -1, CompareMethod.Binary);
                hdreporttitle.Value = strTypeText.Trim();

            }

            hdSelectedItem.Value = nodes[0];
            // pageLoadSearch runs again on the client after the selection postback.
            System.Web.UI.ScriptManager.RegisterStartupScript(this.Page, this.Page.GetType(), "pageLoad", "pageLoadSearch();", true);

        }
        catch (Exception ex)
        {
            Exception excep = ex;
            System.Text.StringBuilder addExString = new System.Text.StringBuilder();
            addExString.Append("User=" + Session["username"]);
            addExString.Append("; CurrentProject=" + Session["CurrentProject"]);
            ExceptionHandler(excep, addExString.ToString());
        }
    }

    #region Exception Handling
    /// <summary>
    /// The error text shown is whatever Services.ErrorHandlingService returns for the exception and
    /// the extra context. If that call fails too, the full exception is written straight into the
    /// response under a red heading.
    /// </summary>
    private void ExceptionHandler(Exception ex, string strAdditionalInfo = "")
    {
        try
        {
            lblMessage.Visible = true;
            lblMessage.InnerText = Services.ErrorHandlingService(ex, strAdditionalInfo);
        }
        catch (Exception excep)
        {

            Response.Write("<h1 style=\"font-family: Arial, Helvetica, sans-serif; font-size: 14px; font-weight: bold; color: #FF0000\">Error in Application</h1> <br />" + excep.ToString());
        }
    }

    //procedure to change the Div visibility on the basis of reports selected from radiobutton list of reports
    protected void rbtnReportList_SelectedIndexChanged(object sender, EventArgs e)
    {
        //display the  div of Category drop down list on selection of respective radiobutton from the report list
        if (Conversions.ToDouble(rbtnReportList.SelectedValue) == 1 | Conversions.ToDouble(rbtnReportList.SelectedValue) == 2 | Conversions.ToDouble(rbtnReportList.SelectedValue) == 3 | Conversions.ToDouble(rbtnReportList.SelectedValue) == 4 | Conversions.ToDouble(rbtnReportList.SelectedValue) == 5 | Conversions.ToDouble(rbtnReportList.SelectedValue) == 6 | Conversions.ToDouble(rbtnReportList.SelectedValue) == 7 | Conversions.ToDouble(rbtnReportList.SelectedValue) == 8)
        {
            // The checks below run in order, and later ones overwrite the visibility set by
            // earlier ones. For 3: details shown, category and built-up hidden. For 10: built-up
            // shown, details and category hidden. For 14: details, category, reset and show-basic
            // shown.
            divDetail.Visible = true;
            divCatgory.Visible = false;
        }
        else
        {
            divDetail.Visible = false;
        }

        //display the builtuparea text box on selection of respective radiobutton from the report list
        if (Conversions.ToDouble(rbtnReportList.SelectedValue) == 9 | Conversions.ToDouble(rbtnReportList.SelectedValue) == 10 | Conversions.ToDouble(rbtnReportList.SelectedValue) == 11 | Conversions.ToDouble(rbtnReportList.SelectedValue) == 12)
        {
            // Cost breakup reports show only the built-up area box.
            divBuiltUpArea.Visible = true;
            divDetail.Visible = false;
            divCatgory.Visible = false;
        }
        else
        {
            divBuiltUpArea.Visible = false;
            // For every value outside 9 to 12 the details panel ends up visible, whatever the
            // first check set.
            divDetail.Visible = true;
        }

        //display the div for taskwise variance on selection of respective radiobutton from the report list
        //display the div for taskwise variance level2 on selection of respective radiobutton from the report list
        if (Conversions.ToDouble(rbtnReportList.SelectedValue) == 13 | Conversions.ToDouble(rbtnReportList.SelectedValue) == 14)
        {
            // Reports 13 and 14 also show the category list, which is sent as SelectedCategory
            // when those reports are printed.
            divDetail.Visible = true;
            btnReset.Visible = true;
            divCatgory.Visible = true;
        }

        //display the div for material and labour variance on selection of respective radiobutton from the report list
        //display the div for material and labour variance level2 on selection of respective radiobutton from the report list
        else if (Conversions.ToDouble(rbtnReportList.SelectedValue) == 15 | Conversions.ToDouble(rbtnReportList.SelectedValue) == 16)
        {
            // Reports 15 and 16 show the reset link but hide the category list, since their print
            // URL always sends category 0.
            divDetail.Visible = true;
            btnReset.Visible = true;
            divCatgory.Visible = false;
        }
        else
        {
        }

        //hide the chkshowBasic on selection of some reports
        if (Conversions.ToDouble(rbtnReportList.SelectedValue) == 13 | Conversions.ToDouble(rbtnReportList.SelectedValue) == 14 | Conversions.ToDouble(rbtnReportList.SelectedValue) == 15 | Conversions.ToDouble(rbtnReportList.SelectedValue) == 16)
            divchkShowBasic.Visible = true;
        else
        {
            divchkShowBasic.Visible = false;
        }
        // Changing the report always clears the filters, so date types loaded for the previous
        // report family are never reused.
        btnReset_Click(sender, e);
        //to load report when user selects tasktype and applies from date and to date
        System.Web.UI.ScriptManager.RegisterStartupScript(this.Page, this.Page.GetType(), "pageLoad", "pageLoadSearch();", true);

    }

    //procedure to set the controls accordingly to selected date type
    protected void chkApply_CheckedChanged(object sender, EventArgs e)
    {

        // Turning Apply on enables the filters, resets both dates to today and loads date types
        // for the current report family.
        if (chkApply.Checked)
        {
            lblDateType.Enabled = true;
            ddlDateType.Enabled = true;
            lblStatus.Enabled = true;
            chklistStatus.Enabled = true;
            lblFromDate.Enabled = true;
            txtFromDate_TaskVar.Enabled = true;
            lblToDate.Enabled = true;
            txtToDate_TaskVar.Enabled = true;
            txtFromDate_TaskVar.Text = Conversions.ToString(System.DateTime.Today);
            txtToDate_TaskVar.Text = Conversions.ToString(System.DateTime.Today);
            DataTable objDt = new DataTable();
            BusinessLogicLayer.ReportBL objBl = new BusinessLogicLayer.ReportBL();
            // Reports 1 to 8 load date-type set 2 and reports 13 to 16 load set 1. For any other
            // value (9 to 12) objDt stays an empty table, so the dropdown is not bound and stays
            // empty.
            if (Conversions.ToDouble(rbtnReportList.SelectedValue) == 1 | Conversions.ToDouble(rbtnReportList.SelectedValue) == 2 | Conversions.ToDouble(rbtnReportList.SelectedValue) == 3 | Conversions.ToDouble(rbtnReportList.SelectedValue) == 4 | Conversions.ToDouble(rbtnReportList.SelectedValue) == 5 | Conversions.ToDouble(rbtnReportList.SelectedValue) == 6 | Conversions.ToDouble(rbtnReportList.SelectedValue) == 7 | Conversions.ToDouble(rbtnReportList.SelectedValue) == 8)
                objDt = objBl.GetOnApply(2);
            else if (Conversions.ToDouble(rbtnReportList.SelectedValue) == 13 | Conversions.ToDouble(rbtnReportList.SelectedValue) == 14 | Conversions.ToDouble(rbtnReportList.SelectedValue) == 15 | Conversions.ToDouble(rbtnReportList.SelectedValue) == 16)
                objDt = objBl.GetOnApply(1);
            if (objDt.Rows.Count > 0)
            {
                // Each date type binds its Id as the value and its DateType column as the text;
                // both are read later by the print and export code.
                ddlDateType.DataSource = objDt;
                ddlDateType.DataValueField = objDt.Columns["Id"].ToString();
                ddlDateType.DataTextField = objDt.Columns["DateType"].ToString();
                ddlDateType.DataBind();
            }
        }
        else
        {
            // Turning Apply off disables the filters and clears the date types, matching what
            // btnReset_Click does.
            lblDateType.Enabled = false;
            ddlDateType.Enabled = false;
            lblStatus.Enabled = false;
            chklistStatus.Enabled = false;
            lblFromDate.Enabled = false;
            txtFromDate_TaskVar.Enabled = false;
            lblToDate.Enabled = false;
            txtToDate_TaskVar.Enabled = false;
            ddlDateType.Items.Clear();
            txtFromDate_TaskVar.Text = Conversions.ToString(System.DateTime.Today);
            txtToDate_TaskVar.Text = Conversions.ToString(System.DateTime.Today);
        }
        //to load report when change the check/uncheck state of checkbox and selects from date and to date
        System.Web.UI.ScriptManager.RegisterStartupScript(this.Page, this.Page.GetType(), "pageLoad", "pageLoadSearch();", true);
    }

    #endregion

    #region "Excel File Implementation Engineering---NEW EXCELREPORT CONCEPT"

    //Procedure to make file for export to excel which contains nothing but fields
    public void Material_Cost_Breakup_ExcelReport(string fileName, string ProjectName, string builtuparea)
    {
        // Builds a workbook in memory with EPPlus and streams it to the browser as an .xlsx
        // download in the same response.
        lblMessage.Visible = false;
        lblMessage.InnerText = "";
        string strTreeId = "";
        //0>Non Started 4>Started 5>Complete
        int intDateType;
        string strStatusIds;
        DataSet objdt; //declare object of Datatable
        DateTime FromDate;
        DateTime TODate;
        try
        {
            DataAccessLayer.TaskDL objTaskSql = new DataAccessLayer.TaskDL();
            intDateType = 0;
            strStatusIds = "";
            // The tree id follows the same rule as the print handler: the project number plus "."
            // for the whole project, otherwise the stored tree id.
            if (Conversions.ToDouble(hdTaskNo.Value) == 0)
                strTreeId = ddlProjectList.SelectedItem.Value + ".";
            else
            {
                strTreeId = hdTreeId.Value;
            }
            // The wide fixed date range is used unless Apply is checked, in which case the filter
            // boxes override it.
            FromDate = System.Convert.ToDateTime("01/01/1900");
            TODate = System.Convert.ToDateTime("01/01/2099");

            if (chkApply.Checked)
            {
                intDateType = Conversions.ToInteger(ddlDateType.SelectedItem.Value);
                FromDate = System.Convert.ToDateTime(txtFromDate_TaskVar.Text.Trim());
                TODate = System.Convert.ToDateTime(txtToDate_TaskVar.Text.Trim());
                // Status ids are joined with a trailing comma, in the same format the variance
                // insert receives.
                for (int i = 0; i <= chklistStatus.Items.Count - 1; i++)
                {
                    if (chklistStatus.Items[i].Selected)
                        strStatusIds = strStatusIds + chklistStatus.Items[i].Value + ",";
                }
            }
            int pagenumber = 1;
            // Only page 1 is fetched, with the page size taken from the ExcelReportPageSize
            // setting, so rows past the first page are not written. The project value goes through
            // Val and rounding before the integer conversion.
            objdt = objTaskSql.SP_ExpRpt_MatCostBreakup(Conversions.ToInteger(Math.Round(Conversion.Val(ddlProjectList.SelectedValue))), strTreeId, intDateType, FromDate, TODate, strStatusIds, pagenumber, Conversions.ToInteger(ConfigurationManager.AppSettings["ExcelReportPageSize"]), System.Convert.ToDecimal(builtuparea));

            //defines workbook object
            if (objdt.Tables[1].Rows.Count > 0)
            {

                //Defines Excelpackage object

                ExcelPackage objExcelpakage = new ExcelPackage();
                // The logo path is the application's physical root plus a constant file path, and
                // Image.FromFile loads it from disk.
                string logoFile = System.Web.Hosting.HostingEnvironment.ApplicationPhysicalPath + Constants.CompanyImageLogofile;
                //(from report  table )
                OfficeOpenXml.ExcelWorksheet workSheet1 = objExcelpakage.Workbook.Worksheets.Add(fileName);
                int rowStart = 0;
                int colStart = 0;
                int rowEnd = 0;
                int colEnd = 0;
                int logowidth = 119;
                int logoheight = 228;
                //first image I want to insert
                System.Drawing.Image img = System.Drawing.Image.FromFile(logoFile);
                var excelImage = workSheet1.Drawings.AddPicture("logo", img);
                //Header for the report
                excelImage.SetPosition(rowStart, 0, colStart, 0);
                excelImage.SetPosition(rowEnd, colEnd);
                excelImage.SetSize(logowidth, logoheight);
                excelImage.SetSize(100);

                //Protecting the sheet from edit
                workSheet1.Protection.IsProtected = false;
                workSheet1.Protection.AllowSelectLockedCells = false;

                //end row heading etc
                ExcelRange excelrang = workSheet1.Cells["B2:I2"];
                workSheet1.Cells["B2:I2"].Merge = true;
                workSheet1.Cells["B2:I2"].Style.HorizontalAlignment = OfficeOpenXml.Style.ExcelHorizontalAlignment.Center;
                workSheet1.Cells["B2:I2"].Style.VerticalAlignment = OfficeOpenXml.Style.ExcelVerticalAlignment.Center;
                workSheet1.Cells["B2:I2"].Value = fileName;
                excelrang.Style.Font.Bold = true;
                excelrang.Style.Font.Size = 12.5f;

                excelrang = workSheet1.Cells["B3:I3"];
                workSheet1.Cells["B3:I3"].Merge = true;
                workSheet1.Cells["B3:I3"].Style.HorizontalAlignment = OfficeOpenXml.Style.ExcelHorizontalAlignment.Center;
                workSheet1.Cells["B3:I3"].Style.VerticalAlignment = OfficeOpenXml.Style.ExcelVerticalAlignment.Center;
                workSheet1.Cells["B3:I3"].Value = ProjectName;
                excelrang.Style.Font.Bold = true;
                excelrang.Style.Font.Size = 12;

                excelrang = workSheet1.Cells["B4:I4"];
                workSheet1.Cells["B4:I4"].Merge = true;
                workSheet1.Cells["B4:I4"].Style.HorizontalAlignment = OfficeOpenXml.Style.ExcelHorizontalAlignment.Center;
                workSheet1.Cells["B4:I4"].Style.VerticalAlignment = OfficeOpenXml.Style.ExcelVerticalAlignment.Center;
                workSheet1.Cells["B4:I4"].Value = "Built Up := " + builtuparea;
                excelrang.Style.Font.Bold = true;
                excelrang.Style.Font.Size = 11;



                //print header in xl sheet
                workSheet1.Cells["A7:A7"].Value = "Sr.No.";
                CustomSpreadsheetService.ApplyStyleSheetBorder(workSheet1, "A7:A7", true, 1, false, "white", true, 1, 10, false, OfficeOpenXml.Style.ExcelHorizontalAlignment.General, OfficeOpenXml.Style.ExcelVerticalAlignment.Center, false, 0.0d, 0.0d, false, 0, 10);
                CustomSpreadsheetService.ApplyStyleSheetFontS(workSheet1, "A7:A7", false, 10, false, "", true, 1, "");
                workSheet1.Cells["B7:B7"].Value = "Material Category";
                CustomSpreadsheetService.ApplyStyleSheetBorder(workSheet1, "B7:B7", true, 1, false, "white", true, 2, 30, false, OfficeOpenXml.Style.ExcelHorizontalAlignment.General, OfficeOpenXml.Style.ExcelVerticalAlignment.Center, false, 0.0d, 0.0d, false, 0, 10);
                CustomSpreadsheetService.ApplyStyleSheetFontS(workSheet1, "B7:B7", false, 10, false, "", true, 1, "");
                workSheet1.Cells["C7:C7"].Value = "Estimated Cost / Sft.";
                CustomSpreadsheetService.ApplyStyleSheetBorder(workSheet1, "C7:C7", true, 1, false, "white", true, 3, 20, false, OfficeOpenXml.Style.ExcelHorizontalAlignment.General, OfficeOpenXml.Style.ExcelVerticalAlignment.Center, false, 0.0d, 0.0d, false, 0, 10);
                CustomSpreadsheetService.ApplyStyleSheetFontS(workSheet1, "C7:C7", false, 10, false, "", true, 1, "");
                workSheet1.Cells["D7:D7"].Value = "Actual Cost /Sft.";
                CustomSpreadsheetService.ApplyStyleSheetBorder(workSheet1, "D7:D7", true, 1, false, "white", true, 4, 20, false, OfficeOpenXml.Style.ExcelHorizontalAlignment.General, OfficeOpenXml.Style.ExcelVerticalAlignment.Center, false, 0.0d, 0.0d, false, 0, 10);
                CustomSpreadsheetService.ApplyStyleSheetFontS(workSheet1, "D7:D7", false, 10, false, "", true, 1, "");


                //start adding other details at the bottom after populate all the records in database.
                int rowcount = 8;
                foreach (DataRow dr in objdt.Tables[1].Rows)
                {
                    // Each address is built as "A8:A8", "A9:A9" and so on. The row number and both
                    // cost columns are parsed as doubles, so a non-numeric value throws and its
                    // message is shown through the outer catch.
                    workSheet1.Cells["A" + Conversion.Val(rowcount) + ":A" + Conversion.Val(rowcount)].Value = System.Convert.ToDouble(dr["ROW_NUM"].ToString().Trim());
                    CustomSpreadsheetService.ApplyStyleSheetBorder(workSheet1, "A" + Conversion.Val(rowcount) + ":A" + Conversion.Val(rowcount), true, 1, false, "white", false, 0, 10, false, OfficeOpenXml.Style.ExcelHorizontalAlignment.General, OfficeOpenXml.Style.ExcelVerticalAlignment.Center, false, 0.0d, 0.0d, false, 0, 10);
                    workSheet1.Cells["B" + Conversion.Val(rowcount) + ":B" + Conversion.Val(rowcount)].Value = (dr["Material Category"]);
                    CustomSpreadsheetService.ApplyStyleSheetBorder(workSheet1, "B" + Conversion.Val(rowcount) + ":B" + Conversion.Val(rowcount), true, 1, false, "white", false, 0, 10, false, OfficeOpenXml.Style.ExcelHorizontalAlignment.General, OfficeOpenXml.Style.ExcelVerticalAlignment.Center, false, 0.0d, 0.0d, false, 0, 10);

                    double estcost = System.Convert.ToDouble(dr["Estimated Cost / Sft."].ToString().Trim());
                    workSheet1.Cells["C" + Conversion.Val(rowcount) + ":C" + Conversion.Val(rowcount)].Value = estcost;
                    CustomSpreadsheetService.ApplyStyleSheetBorder(workSheet1, "C" + Conversion.Val(rowcount) + ":C" + Conversion.Val(rowcount), true, 1, false, "white", false, 0, 10, false, OfficeOpenXml.Style.ExcelHorizontalAlignment.General, OfficeOpenXml.Style.ExcelVerticalAlignment.Center, false, 0.0d, 0.0d, false, 0, 10);

                    double actualcost = System.Convert.ToDouble(dr["Actual Cost /Sft."].ToString().Trim());
                    workSheet1.Cells["D" + Conversion.Val(rowcount) + ":D" + Conversion.Val(rowcount)].Value = actualcost;
                    CustomSpreadsheetService.ApplyStyleSheetBorder(workSheet1, "D" + Conversion.Val(rowcount) + ":D" + Conversion.Val(rowcount), true, 1, false, "white", false, 0, 10, false, OfficeOpenXml.Style.ExcelHorizontalAlignment.General, OfficeOpenXml.Style.ExcelVerticalAlignment.Center, false, 0.0d, 0.0d, false, 0, 10);

                    rowcount += 1;


                }


                // The tick count is appended to make the download name unique, and ".xlsx" is
                // added in the header.
                fileName += Conversions.ToString(System.DateTime.Now.Ticks);//create unique filename
                byte[] bin = objExcelpakage.GetAsByteArray(); //conversion output into excelpackage to byte array
                // Headers and content are cleared so only the workbook bytes and the attachment
                // header reach the browser.
                Response.ClearHeaders();
                Response.ClearContent();
                Response.ContentType = "application/vnd.openxmlformats-officedocument.spreadsheetml.sheet";
                Response.AddHeader("Content-Disposition", string.Format("attachment;filename={0}", fileName + ".xlsx"));
                Response.BinaryWrite(bin);
                Response.Flush();
                try
                {
                    // Response.End stops the rest of the page from rendering after the file is
                    // sent. Any exception it raises is ignored here.
                    Response.End();
                }
                catch (Exception ex)
                {
                }
            }
            else
            {
                // With no rows, no file is sent and the message is shown instead.
                lblMessage.Visible = true;
                lblMessage.InnerText = "No Record Found";
                return;
            }
        }
        catch (Exception excep)
        {
            // Any failure, including a built-up text that does not parse as a decimal, is shown as
            // the raw exception message.
            lblMessage.Visible = true;
            lblMessage.InnerText = excep.Message;
        }

    }

    /// <summary>
    /// Same flow and layout as the material breakup export, but it calls the labour breakup query,
    /// names the worksheet "TaskDetails" and fills column B from "Labour Category".
    /// </summary>
    public void Labour_Cost_Breakup_ExcelReport(string fileName, string ProjectName, string builtuparea)
    {
        lblMessage.Visible = false;
        lblMessage.InnerText = "";
        string strTreeId = "";
        //0>Non Started 4>Started 5>Complete
        int intDateType;
        string strStatusIds;
        DataSet objdt; //declare object of Datatable
        DateTime FromDate;
        DateTime TODate;
        try
        {
            DataAccessLayer.TaskDL objTaskSql = new DataAccessLayer.TaskDL();
            intDateType = 0;
            strStatusIds = "";
            if (Conversions.ToDouble(hdTaskNo.Value) == 0)
                strTreeId = ddlProjectList.SelectedItem.Value + ".";
            else
            {
                strTreeId = hdTreeId.Value;
            }
            FromDate = System.Convert.ToDateTime("01/01/1900");
            TODate = System.Convert.ToDateTime("01/01/2099");

            if (chkApply.Checked)
            {
                intDateType = Conversions.ToInteger(ddlDateType.SelectedItem.Value);
                FromDate = System.Convert.ToDateTime(txtFromDate_TaskVar.Text.Trim());
                TODate = System.Convert.ToDateTime(txtToDate_TaskVar.Text.Trim());
                for (int i = 0; i <= chklistStatus.Items.Count - 1; i++)
                {
                    if (chklistStatus.Items[i].Selected)
                        strStatusIds = strStatusIds + chklistStatus.Items[i].Value + ",";
                }
            }
            int pagenumber = 1;
            objdt = objTaskSql.SP_ExpRpt_LabCostBreakup(Conversions.ToInteger(Math.Round(Conversion.Val(ddlProjectList.SelectedValue))), strTreeId, intDateType, FromDate, TODate, strStatusIds, pagenumber, Conversions.ToInteger(ConfigurationManager.AppSettings["ExcelReportPageSize"]), System.Convert.ToDecimal(builtuparea));

            //defines workbook object
            if (objdt.Tables[1].Rows.Count > 0)
            {

                //Defines Excelpackage object

                ExcelPackage objExcelpakage = new ExcelPackage();
                string logoFile = System.Web.Hosting.HostingEnvironment.ApplicationPhysicalPath + Constants.CompanyImageLogofile;
                //(from report  table )
                OfficeOpenXml.ExcelWorksheet workSheet1 = objExcelpakage.Workbook.Worksheets.Add("TaskDetails");
                int rowStart = 0;
                int colStart = 0;
                int rowEnd = 0;
                int colEnd = 0;
                int logowidth = 119;
                int logoheight = 228;
                //first image I want to insert
                System.Drawing.Image img = System.Drawing.Image.FromFile(logoFile);
                var excelImage = workSheet1.Drawings.AddPicture("logo", img);
                //Header for the report
                excelImage.SetPosition(rowStart, 0, colStart, 0);
                excelImage.SetPosition(rowEnd, colEnd);
                excelImage.SetSize(logowidth, logoheight);
                excelImage.SetSize(100);

                //Protecting the sheet from edit
                workSheet1.Protection.IsProtected = false;
                workSheet1.Protection.AllowSelectLockedCells = false;

                //end row heading etc
                ExcelRange excelrang = workSheet1.Cells["B2:I2"];
                workSheet1.Cells["B2:I2"].Merge = true;
                workSheet1.Cells["B2:I2"].Style.HorizontalAlignment = OfficeOpenXml.Style.ExcelHorizontalAlignment.Center;
                workSheet1.Cells["B2:I2"].Style.VerticalAlignment = OfficeOpenXml.Style.ExcelVerticalAlignment.Center;
                workSheet1.Cells["B2:I2"].Value = fileName;
                excelrang.Style.Font.Bold = true;
                excelrang.Style.Font.Size = 12.5f;

                excelrang = workSheet1.Cells["B3:I3"];
                workSheet1.Cells["B3:I3"].Merge = true;
                workSheet1.Cells["B3:I3"].Style.HorizontalAlignment = OfficeOpenXml.Style.ExcelHorizontalAlignment.Center;
                workSheet1.Cells["B3:I3"].Style.VerticalAlignment = OfficeOpenXml.Style.ExcelVerticalAlignment.Center;
                workSheet1.Cells["B3:I3"].Value = ProjectName;
                excelrang.Style.Font.Bold = true;
                excelrang.Style.Font.Size = 12;

                excelrang = workSheet1.Cells["B4:I4"];
                workSheet1.Cells["B4:I4"].Merge = true;
                workSheet1.Cells["B4:I4"].Style.HorizontalAlignment = OfficeOpenXml.Style.ExcelHorizontalAlignment.Center;
                workSheet1.Cells["B4:I4"].Style.VerticalAlignment = OfficeOpenXml.Style.ExcelVerticalAlignment.Center;
                workSheet1.Cells["B4:I4"].Value = "Built Up := " + builtuparea;
                excelrang.Style.Font.Bold = true;
                excelrang.Style.Font.Size = 11;



                //print header in xl sheet
                workSheet1.Cells["A7:A7"].Value = "Sr.No.";
                CustomSpreadsheetService.ApplyStyleSheetBorder(workSheet1, "A7:A7", true, 1, false, "white", true, 1, 10, false, OfficeOpenXml.Style.ExcelHorizontalAlignment.General, OfficeOpenXml.Style.ExcelVerticalAlignment.Center, false, 0.0d, 0.0d, false, 0, 10);
                CustomSpreadsheetService.ApplyStyleSheetFontS(workSheet1, "A7:A7", false, 10, false, "", true, 1, "");
                workSheet1.Cells["B7:B7"].Value = "Labour Category";
                CustomSpreadsheetService.ApplyStyleSheetBorder(workSheet1, "B7:B7", true, 1, false, "white", true, 2, 30, false, OfficeOpenXml.Style.ExcelHorizontalAlignment.General, OfficeOpenXml.Style.ExcelVerticalAlignment.Center, false, 0.0d, 0.0d, false, 0, 10);
                CustomSpreadsheetService.ApplyStyleSheetFontS(workSheet1, "B7:B7", false, 10, false, "", true, 1, "");
                workSheet1.Cells["C7:C7"].Value = "Estimated Cost / Sft.";
                CustomSpreadsheetService.ApplyStyleSheetBorder(workSheet1, "C7:C7", true, 1, false, "white", true, 3, 20, false, OfficeOpenXml.Style.ExcelHorizontalAlignment.General, OfficeOpenXml.Style.ExcelVerticalAlignment.Center, false, 0.0d, 0.0d, false, 0, 10);
                CustomSpreadsheetService.ApplyStyleSheetFontS(workSheet1, "C7:C7", false, 10, false, "", true, 1, "");
                workSheet1.Cells["D7:D7"].Value = "Actual Cost /Sft.";
                CustomSpreadsheetService.ApplyStyleSheetBorder(workSheet1, "D7:D7", true, 1, false, "white", true, 4, 20, false, OfficeOpenXml.Style.ExcelHorizontalAlignment.General, OfficeOpenXml.Style.ExcelVerticalAlignment.Center, false, 0.0d, 0.0d, false, 0, 10);
                CustomSpreadsheetService.ApplyStyleSheetFontS(workSheet1, "D7:D7", false, 10, false, "", true, 1, "");


                //start adding other details at the bottom after populate all the records in database.
                int rowcount = 8;
                foreach (DataRow dr in objdt.Tables[1].Rows)
                {
                    workSheet1.Cells["A" + Conversion.Val(rowcount) + ":A" + Conversion.Val(rowcount)].Value = System.Convert.ToDouble(dr["ROW_NUM"].ToString().Trim());
                    CustomSpreadsheetService.ApplyStyleSheetBorder(workSheet1, "A" + Conversion.Val(rowcount) + ":A" + Conversion.Val(rowcount), true, 1, false, "white", false, 0, 10, false, OfficeOpenXml.Style.ExcelHorizontalAlignment.General, OfficeOpenXml.Style.ExcelVerticalAlignment.Center, false, 0.0d, 0.0d, false, 0, 10);
                    workSheet1.Cells["B" + Conversion.Val(rowcount) + ":B" + Conversion.Val(rowcount)].Value = (dr["Labour Category"]);
                    CustomSpreadsheetService.ApplyStyleSheetBorder(workSheet1, "B" + Conversion.Val(rowcount) + ":B" + Conversion.Val(rowcount), true, 1, false, "white", false, 0, 10, false, OfficeOpenXml.Style.ExcelHorizontalAlignment.General, OfficeOpenXml.Style.ExcelVerticalAlignment.Center, false, 0.0d, 0.0d, false, 0, 10);

                    double estcost = System.Convert.ToDouble(dr["Estimated Cost / Sft."].ToString().Trim());
                    workSheet1.Cells["C" + Conversion.Val(rowcount) + ":C" + Conversion.Val(rowcount)].Value = (estcost);
                    CustomSpreadsheetService.ApplyStyleSheetBorder(workSheet1, "C" + Conversion.Val(rowcount) + ":C" + Conversion.Val(rowcount), true, 1, false, "white", false, 0, 10, false, OfficeOpenXml.Style.ExcelHorizontalAlignment.General, OfficeOpenXml.Style.ExcelVerticalAlignment.Center, false, 0.0d, 0.0d, false, 0, 10);

                    double actualcost = System.Convert.ToDouble(dr["Actual Cost /Sft."].ToString().Trim());
                    workSheet1.Cells["D" + Conversion.Val(rowcount) + ":D" + Conversion.Val(rowcount)].Value = (actualcost);
                    CustomSpreadsheetService.ApplyStyleSheetBorder(workSheet1, "D" + Conversion.Val(rowcount) + ":D" + Conversion.Val(rowcount), true, 1, false, "white", false, 0, 10, false, OfficeOpenXml.Style.ExcelHorizontalAlignment.General, OfficeOpenXml.Style.ExcelVerticalAlignment.Center, false, 0.0d, 0.0d, false, 0, 10);

                    rowcount += 1;


                }


                fileName += Conversions.ToString(System.DateTime.Now.Ticks);//create unique filename
                byte[] bin = objExcelpakage.GetAsByteArray(); //conversion output into excelpackage to byte array
                Response.ClearHeaders();
                Response.ClearContent();
                Response.ContentType = "application/vnd.openxmlformats-officedocument.spreadsheetml.sheet";
                Response.AddHeader("Content-Disposition", string.Format("attachment;filename={0}", fileName + ".xlsx"));
                Response.BinaryWrite(bin);
                Response.Flush();
                try
                {
                    Response.End();
                }

                catch (Exception ex)
                {
                }

            }
            else
            {
                lblMessage.Visible = true;
                lblMessage.InnerText = "No Record Found";
                return;

            }
        }
        catch (Exception excep)
        {
            lblMessage.Visible = true;
            lblMessage.InnerText = excep.Message;
        }


    }

    //Procedure to generate report in excel file after fetching all the data from database.
    protected void btnexcel_Click(object sender, EventArgs e)
    {
        // Picks an export routine from the selected report's value range and then its display
        // text. Each routine reports back to the client through the ExportExcel script rather than
        // returning a result.
        lblMessage.Visible = false;
        lblMessage.InnerText = "";
        int intchkShowBasic;
        BusinessLogicLayer.ReportBL objrep1;
        string strStatusIds, strFromDate, strToDate;
        int intDateType;
        // The export is refused when no report is selected; unlike the print handler, no project
        // check is made here.
        if (rbtnReportList.SelectedItem == null)
        {
            lblMessage.Visible = true;
            lblMessage.InnerText = "Please select the report";
            return;
        }
        // Cost breakup reports (9–12) need the built-up area as a decimal. An empty box is
        // treated as "0", as in the print handler.
        if (Conversions.ToDouble(rbtnReportList.SelectedValue) == 9 | Conversions.ToDouble(rbtnReportList.SelectedValue) == 10 | Conversions.ToDouble(rbtnReportList.SelectedValue) == 11 | Conversions.ToDouble(rbtnReportList.SelectedValue) == 12)
        {
            if (txtBuiltUpArea.Text.Trim() == "")
                txtBuiltUpArea.Text = Conversions.ToString(0);
            // The match is on the item's exact display text, not its value. Text that matches none
            // of the cases does nothing, and lblMessage stays hidden.
            string reportname = rbtnReportList.SelectedItem.Text;
            if ((Operators.CompareString(reportname, "Labour Cost Breakup", false) == 0))
            {

                // Each case passes its own stored procedure name and the built-up area parsed as a
                // decimal, so the text must be a valid decimal in the current culture.
                EngineeringCostBreakup_ExcelReport("Labour Cost Breakup", Conversions.ToInteger(ddlProjectList.SelectedValue), System.Convert.ToDecimal(txtBuiltUpArea.Text.Trim()), "HighriseReports..SP_ENGG_ExpRpt_LabCostBreakup");
            }
            else if ((Operators.CompareString(reportname, "Material Cost Breakup", false) == 0))
            {
                EngineeringCostBreakup_ExcelReport("Material Cost Breakup", Conversions.ToInteger(ddlProjectList.SelectedValue), System.Convert.ToDecimal(txtBuiltUpArea.Text.Trim()), "HighriseReports..SP_ENGG_ExpRpt_MatCostBreakup");

            }
            else if ((Operators.CompareString(reportname, "Material Consumption BuiltUp Area Wise", false) == 0))
            {
                EngineeringCostBreakup_ExcelReport("Material Consumption BuiltUp Area Wise", Conversions.ToInteger(ddlProjectList.SelectedValue), System.Convert.ToDecimal(txtBuiltUpArea.Text.Trim()), "HighriseReports..SP_ENGG_ExpRpt_MatConsBUAreaWise");

            }
            else if ((Operators.CompareString(reportname, "Direct Cost Breakup for various Tasks", false) == 0))
            {
                EngineeringCostBreakup_ExcelReport("Direct Cost Breakup for various Tasks", Conversions.ToInteger(ddlProjectList.SelectedValue), System.Convert.ToDecimal(txtBuiltUpArea.Text.Trim()), "HighriseReports..SP_ENGG_ExpRpt_DirectCost");

            }
        }
        else if (Conversions.ToDouble(rbtnReportList.SelectedValue) == 13 | Conversions.ToDouble(rbtnReportList.SelectedValue) == 14 | Conversions.ToDouble(rbtnReportList.SelectedValue) == 15 | Conversions.ToDouble(rbtnReportList.SelectedValue) == 16)
        {
            // The same default and Apply-based filter values as in the print handler's variance
            // branch.
            strStatusIds = "";
            intDateType = 0;
            strFromDate = "01/01/1900";
            strToDate = "01/01/2099";
            if (chkApply.Checked)
            {
                intDateType = Conversions.ToInteger(ddlDateType.SelectedItem.Value);
                // The dates make the same parse-and-reformat round trip as in the print handler
                // before Conversions.ToDate reads them again.
                strFromDate = Conversions.ToString(System.Convert.ToDateTime(txtFromDate_TaskVar.Text.Trim()));
                strToDate = Conversions.ToString(System.Convert.ToDateTime(txtToDate_TaskVar.Text.Trim()));
                for (int i = 0; i <= chklistStatus.Items.Count - 1; i++)
                {
                    if (chklistStatus.Items[i].Selected)
                        strStatusIds = strStatusIds + chklistStatus.Items[i].Value + ",";
                }
            }
            if (chkShowBasic.Checked)
            {
                intchkShowBasic = 1;
            }
            else
            {
                intchkShowBasic = 0;
            }

            objrep1 = new ReportBL();

            // The variance rows are inserted first, with the same 0/1 split for 13–14 versus 15–16
            // as in the print handler, so the export query finds them under the session GUID.
            if (Conversions.ToDouble(rbtnReportList.SelectedValue) == 13 | Conversions.ToDouble(rbtnReportList.SelectedValue) == 14)
                objrep1.TaskVaraince_Insert(Conversions.ToInteger(hdTaskNo.Value), Conversions.ToString(Session["username"]), 0, Conversions.ToInteger(ddlProjectList.SelectedItem.Value), Conversions.ToString(Session["compname"]), strStatusIds, intDateType, Conversions.ToDate(strFromDate), Conversions.ToDate(strToDate), SessionManager.GUID, intchkShowBasic);
            else
            {
                objrep1.TaskVaraince_Insert(Conversions.ToInteger(hdTaskNo.Value), Conversions.ToString(Session["username"]), 1, Conversions.ToInteger(ddlProjectList.SelectedItem.Value), Conversions.ToString(Session["compname"]), strStatusIds, intDateType, Conversions.ToDate(strFromDate), Conversions.ToDate(strToDate), SessionManager.GUID, intchkShowBasic);
            }

            string reportname = rbtnReportList.SelectedItem.Text;
            // These texts have to match the list item text exactly, including the double space in
            // "Task Category Variance  -Summary".
            if ((Operators.CompareString(reportname, "Task Category Variance", false) == 0))
            {
                // Each variance export gets the trimmed project name and the selected task group
                // tooltip, not the project number or tree id.
                EngineeringVariance_ExcelReport("Task Category Variance", Strings.Trim(ddlProjectList.SelectedItem.Text), hdnselectedtaskgroup.Value, "HighriseReports..SP_ENGG_ExpRpt_TaskCatgVar");


            }
            else if ((Operators.CompareString(reportname, "Task Category Variance  -Summary", false) == 0))
            {

                EngineeringVariance_ExcelReport("Task Category Variance  -Summary", Strings.Trim(ddlProjectList.SelectedItem.Text), hdnselectedtaskgroup.Value, "HighriseReports..SP_ENGG_ExpRpt_TaskCatgVarSumm");

            }
            else if ((Operators.CompareString(reportname, "Material / Labour Category Variance Details", false) == 0))
            {
                EngineeringVariance_ExcelReport("Material / Labour Category Variance Details", Strings.Trim(ddlProjectList.SelectedItem.Text), hdnselectedtaskgroup.Value, "HighriseReports..SP_ENGG_ExpRpt_MLCatgVarDetails");

            }
            else if ((Operators.CompareString(reportname, "Material / Labour Category Variance", false) == 0))
            {

                EngineeringVariance_ExcelReport("Material / Labour Category Variance", Strings.Trim(ddlProjectList.SelectedItem.Text), hdnselectedtaskgroup.Value, "HighriseReports..SP_ENGG_ExpRpt_MLCatgVarSumm");

            }

        }
        else
        {
            // Any other report goes to the general export. Only the eight display texts below are
            // matched.
            string reportname = rbtnReportList.SelectedItem.Text;
            if ((Operators.CompareString(reportname, "Task Details", false) == 0))
            {

                Engineering_ExcelReport("Task Details", hdnselectedtaskgroup.Value, "HighriseReports..SP_ENGG_ExpRpt_TaskDetail");

            }
            else if ((Operators.CompareString(reportname, "Material Requirements Taskwise", false) == 0))
            {
                Engineering_ExcelReport("Material Requirements Taskwise", hdnselectedtaskgroup.Value, "HighriseReports..SP_ENGG_ExpRpt_MatReqTaskwise");

            }
            else if ((Operators.CompareString(reportname, "Labour Requirements Taskwise", false) == 0))
            {
                Engineering_ExcelReport("Labour Requirements Taskwise", hdnselectedtaskgroup.Value, "HighriseReports..SP_ENGG_ExpRpt_LabReqTaskwise");

            }
            else if ((Operators.CompareString(reportname, "Equipment Requirements Taskwise", false) == 0))
            {
                Engineering_ExcelReport("Equipment Requirements Taskwise", hdnselectedtaskgroup.Value, "HighriseReports..SP_ENGG_ExpRpt_EqpReqTaskwise");

            }

            else if ((Operators.CompareString(reportname, "Material Variation", false) == 0))
            {
                Engineering_ExcelReport("Material Variation", hdnselectedtaskgroup.Value, "HighriseReports..SP_ENGG_ExpRpt_MatVariation");

            }
            else if ((Operators.CompareString(reportname, "Item Rate", false) == 0))
            {
                Engineering_ExcelReport("Item Rate", hdnselectedtaskgroup.Value, "HighriseReports..SP_ENGG_ExpRpt_ItemRate");

            }
            else if ((Operators.CompareString(reportname, "Dependencies", false) == 0))
            {
                Engineering_ExcelReport("Dependencies", hdnselectedtaskgroup.Value, "HighriseReports..SP_ENGG_ExpRpt_Dependencies");

            }
            else if ((Operators.CompareString(reportname, "Total Estimate Taskwise", false) == 0))
            {
                Engineering_ExcelReport("Total Estimate Taskwise", hdnselectedtaskgroup.Value, "HighriseReports..SP_ENGG_ExpRpt_TotEstTaskwise");

            }
        }

    }

    //procedure to generate engineering excel report
    public void Engineering_ExcelReport(string fileName, string TaskGroupSelected, string SPName)
    {
        // Exports a general engineering report as one workbook per result page. The outcome goes
        // to the client-side ExportExcel function as JSON, both on success and on failure.
        lblMessage.Visible = false;
        lblMessage.InnerText = "";
        ExportExcelResponse Excelresponse = new ExportExcelResponse();
        string msg = "";
        bool isSuccess = false;
        List<ExportExcelFileList> exportExcelFileList = new List<ExportExcelFileList>();
        string strTreeId = "";
        //0>Non Started 4>Started 5>Complete
        int intDateType;
        string strStatusIds;
        DataSet objdt; //declare object of Datatable
        DateTime FromDate;
        DateTime TODate;
        try
        {
            DataAccessLayer.TaskDL objTaskSql = new DataAccessLayer.TaskDL();
            intDateType = 0;
            strStatusIds = "";
            // The tree id follows the shared rule: the project number plus "." when no task is
            // selected, otherwise hdTreeId.
            if (Conversions.ToDouble(hdTaskNo.Value) == 0)
                strTreeId = ddlProjectList.SelectedItem.Value + ".";
            else
            {
                strTreeId = hdTreeId.Value;
            }
            FromDate = System.Convert.ToDateTime("01/01/1900");
            TODate = System.Convert.ToDateTime("01/01/2099");

            // The Apply filters override the defaults here in the same way as in the cost breakup
            // exports.
            if (chkApply.Checked)
            {
                intDateType = Conversions.ToInteger(ddlDateType.SelectedItem.Value);
                FromDate = System.Convert.ToDateTime(txtFromDate_TaskVar.Text.Trim());
                TODate = System.Convert.ToDateTime(txtToDate_TaskVar.Text.Trim());
                for (int i = 0; i <= chklistStatus.Items.Count - 1; i++)
                {
                    if (chklistStatus.Items[i].Selected)
                        strStatusIds = strStatusIds + chklistStatus.Items[i].Value + ",";
                }
            }

            int currentPageNumber = 1;
            //Get result sets from database
            objdt = new DataSet();
            // Tables[0] of each result carries Total_Pages, ReportFileName and LogoFilePath, and
            // Tables[2] holds the data rows. A result with fewer than three tables throws, and the
            // catch sends the message to the client.
            objdt = objTaskSql.SP_ExportEngineering_Reports(Conversions.ToInteger(Math.Round(Conversion.Val(ddlProjectList.SelectedValue))), strTreeId, intDateType, FromDate, TODate, strStatusIds, currentPageNumber, SPName);
            if (objdt.Tables[2] != null && objdt.Tables[2].Rows.Count > 0)
            {
                int totalPages = Conversions.ToInteger(objdt.Tables[0].Rows[0]["Total_Pages"].ToString());
                ExportExcelFileList objExportFile = new ExportExcelFileList();
                ArrayList arrFile = new ArrayList();

                //For unique file name
                string filenamesuffix = System.DateTime.Now.Ticks.ToString();
                // A single page reuses the result already fetched and is named with the suffix
                // "_00001" from the D5 format.
                if (totalPages == 1)
                {
                    //Create worksheet document
                    arrFile = CustomSpreadsheetService.CreateExcelDocument(objdt, objdt.Tables[0].Rows[0]["ReportFileName"].ToString() + filenamesuffix + "_" + currentPageNumber.ToString("D5"), objdt.Tables[0].Rows[0]["LogoFilePath"].ToString());
                    // CreateExcelDocument returns a list whose [0] is the success flag, [1] the
                    // file name on success and [2] the error text on failure. Saved names are sent
                    // back with a "Temp/" prefix.
                    if (Operators.ConditionalCompareObjectEqual(arrFile[0], true, false))
                    {
                        isSuccess = true;
                        objExportFile.FileNmae = Conversions.ToString(Operators.ConcatenateObject("Temp/", arrFile[1]));
                        exportExcelFileList.Add(objExportFile);
                    }
                    else
                    {
                        isSuccess = false;
                        msg = Conversions.ToString(arrFile[2]);
                    }

                }
                else
                {
                    // Pages are requested as 1 to totalPages. For example, 3 pages give files
                    // ending in _00001, _00002 and _00003, and page 1 is fetched again here. The
                    // loop stops at the first failed page.
                    for (int i = 0; i <= totalPages - 1; i++)
                    {
                        objExportFile = new ExportExcelFileList();
                        objdt = objTaskSql.SP_ExportEngineering_Reports(Conversions.ToInteger(Math.Round(Conversion.Val(ddlProjectList.SelectedValue))), strTreeId, intDateType, FromDate, TODate, strStatusIds, i + 1, SPName);
                        arrFile = CustomSpreadsheetService.CreateExcelDocument(objdt, objdt.Tables[0].Rows[0]["ReportFileName"].ToString() + filenamesuffix + "_" + (i + 1).ToString("D5"), objdt.Tables[0].Rows[0]["LogoFilePath"].ToString());
                        if (Operators.ConditionalCompareObjectEqual(arrFile[0], true, false))
                        {
                            isSuccess = true;
                            objExportFile.FileNmae = Conversions.ToString(Operators.ConcatenateObject("Temp/", arrFile[1]));
                            exportExcelFileList.Add(objExportFile);
                        }
                        else
                        {
                            isSuccess = false;
                            msg = Conversions.ToString(arrFile[2]);
                            break;
                        }

                    }

                }
                // One failed page sets isSuccess to false, so the response then carries no file
                // list, even for pages already built.
                if (isSuccess)
                {
                    Excelresponse.IsSuccess = true;
                    Excelresponse.ExportExcelFileList = exportExcelFileList;
                }
                else
                    Excelresponse.IsSuccess = false;
            }
            else
            {
                // No data rows gives the client a "No Record" message.
                Excelresponse.ClientMessage = "No Record";
                Excelresponse.IsSuccess = false;
            }
        }
        catch (Exception ex)
        {
            Excelresponse.IsSuccess = false;
            Excelresponse.ClientMessage = ex.Message.ToString();
        }

        // The response object is serialized to JSON and put inline as the argument of ExportExcel
        // in a startup script.
        ScriptManager.RegisterStartupScript(this, this.GetType(), "ajax", "ExportExcel(" + JsonConvert.SerializeObject(Excelresponse) + ");", true);
    }
    //procedure to generate engineering excel report
    public void EngineeringVariance_ExcelReport(string fileName, string ProjectName, string TaskName, string SPName)
    {

        // Exports a variance report by page. The query is keyed by descriptive text and the
        // session GUID rather than by tree id.
        lblMessage.Visible = false;
        lblMessage.InnerText = "";
        ExportExcelResponse Excelresponse = new ExportExcelResponse();
        string msg = "";
        bool isSuccess = false;
        List<ExportExcelFileList> exportExcelFileList = new List<ExportExcelFileList>();
        DataSet objdt; //declare object of Datatable
        string strfilterdate, strshowbasic;
        DateTime FromDate;
        DateTime TODate;
        List<string> items = new List<string>();
        try
        {
            DataAccessLayer.TaskDL objTaskSql = new DataAccessLayer.TaskDL();

            strfilterdate = "";
            strshowbasic = "";
            FromDate = System.Convert.ToDateTime("01/01/1900");
            TODate = System.Convert.ToDateTime("01/01/2099");

            // With Apply checked the date filter becomes display text in the form "<date type>
            // Date From <from> To <to>".
            if (chkApply.Checked)
            {
                FromDate = System.Convert.ToDateTime(txtFromDate_TaskVar.Text.Trim());
                TODate = System.Convert.ToDateTime(txtToDate_TaskVar.Text.Trim());
                strfilterdate = ddlDateType.SelectedItem.Text + " Date From " + Conversions.ToString(FromDate) + " To " + Conversions.ToString(TODate) + "";
                string checkedItems = "";

                items = new List<string>();
                // Status values are turned into quoted labels: "4" becomes 'Started', "5" becomes
                // 'Completed' and "1,2,3" becomes 'Non Started'.
                foreach (ListItem cb in chklistStatus.Items)
                {
                    if (cb.Selected)
                    {
                        if (Operators.CompareString(cb.Value, "4", false) == 0)
                            items.Add("'Started'");
                        if (Operators.CompareString(cb.Value, "5", false) == 0)
                            items.Add("'Completed'");
                        if (Operators.CompareString(cb.Value, "1,2,3", false) == 0)
                            items.Add("'Non Started'");
                    }

                }


                checkedItems = string.Join(",", items.ToArray());

                // For example, Started and Non Started selected give "Task Status in
                // ('Started','Non Started') ,". With nothing selected no status text is added.
                if (!string.IsNullOrEmpty(checkedItems))
                    strshowbasic = strshowbasic + "Task Status in (" + checkedItems + ") ,";
            }
            // The tax wording is always appended. With only Started selected and Show Basic
            // cleared the text is "Task Status in ('Started') , Shown Amount With Tax".
            if (chkShowBasic.Checked)
                strshowbasic = strshowbasic + " Shown Amount Without Tax";
            else
            {
                strshowbasic = strshowbasic + " Shown Amount With Tax";
            }
            exportExcelFileList = new List<ExportExcelFileList>();

            int currentPageNumber = 1;
            //Get result sets from database
            objdt = new DataSet();


            // The query gets the same session GUID that btnexcel_Click passed to
            // TaskVaraince_Insert just before, together with the user name and company name from
            // session.
            objdt = objTaskSql.SP_ExportEngineeringVariance_Reports(ProjectName, TaskName, strfilterdate, strshowbasic, Conversions.ToString(Session["username"]), Session["CompName"].ToString(), SessionManager.GUID, currentPageNumber, SPName);
            if (objdt.Tables[2] != null && objdt.Tables[2].Rows.Count > 0)
            {
                int totalPages = Conversions.ToInteger(objdt.Tables[0].Rows[0]["Total_Pages"].ToString());
                ExportExcelFileList objExportFile = new ExportExcelFileList();
                ArrayList arrFile = new ArrayList();

                //For unique file name
                string filenamesuffix = System.DateTime.Now.Ticks.ToString();
                if (totalPages == 1)
                {
                    //Create worksheet document
                    arrFile = CustomSpreadsheetService.CreateExcelDocument(objdt, objdt.Tables[0].Rows[0]["ReportFileName"].ToString() + filenamesuffix + "_" + currentPageNumber.ToString("D5"), objdt.Tables[0].Rows[0]["LogoFilePath"].ToString());
                    if (Operators.ConditionalCompareObjectEqual(arrFile[0], true, false))
                    {
                        isSuccess = true;
                        objExportFile.FileNmae = Conversions.ToString(Operators.ConcatenateObject("Temp/", arrFile[1]));
                        exportExcelFileList.Add(objExportFile);
                    }
                    else
                    {
                        isSuccess = false;
                        msg = Conversions.ToString(arrFile[2]);
                    }

                }
                else
                {
                    // Paging, naming and failure handling follow the same pattern as
                    // Engineering_ExcelReport, with every page fetched by page number.
                    for (int i = 0; i <= totalPages - 1; i++)
                    {
                        objExportFile = new ExportExcelFileList();
                        objdt = objTaskSql.SP_ExportEngineeringVariance_Reports(ProjectName, TaskName, strfilterdate, strshowbasic, Conversions.ToString(Session["username"]), Session["CompName"].ToString(), SessionManager.GUID, i + 1, SPName);
                        arrFile = CustomSpreadsheetService.CreateExcelDocument(objdt, objdt.Tables[0].Rows[0]["ReportFileName"].ToString() + filenamesuffix + "_" + (i + 1).ToString("D5"), objdt.Tables[0].Rows[0]["LogoFilePath"].ToString());
                        if (Operators.ConditionalCompareObjectEqual(arrFile[0], true, false))
                        {
                            isSuccess = true;
                            objExportFile.FileNmae = Conversions.ToString(Operators.ConcatenateObject("Temp/", arrFile[1]));
                            exportExcelFileList.Add(objExportFile);
                        }
                        else
                        {
                            isSuccess = false;
                            msg = Conversions.ToString(arrFile[2]);
                            break;
                        }

                    }

                }
                if (isSuccess)
                {
                    Excelresponse.IsSuccess = true;
                    Excelresponse.ExportExcelFileList = exportExcelFileList;
                }
                else
                    Excelresponse.IsSuccess = false;
            }
            else
            {
                Excelresponse.ClientMessage = "No Record";
                Excelresponse.IsSuccess = false;
            }
        }
        catch (Exception ex)
        {
            Excelresponse.IsSuccess = false;
            Excelresponse.ClientMessage = ex.Message.ToString();
        }

        ScriptManager.RegisterStartupScript(this, this.GetType(), "ajax", "ExportExcel(" + JsonConvert.SerializeObject(Excelresponse) + ");", true);
    }

    //procedure to generate engineering excel report
    public void EngineeringCostBreakup_ExcelReport(string fileName, int ProjectId, decimal Builtuparea, string SPName)
    {
        // Exports a cost breakup report by page, using the project number, the tree id and the
        // built-up area; no date or status filters are applied.
        lblMessage.Visible = false;
        lblMessage.InnerText = "";
        ExportExcelResponse Excelresponse = new ExportExcelResponse();
        string msg = "";
        bool isSuccess = false;
        List<ExportExcelFileList> exportExcelFileList = new List<ExportExcelFileList>();
        DataSet objdt; //declare object of Datatable
        string strTreeId = "";
        try
        {
            DataAccessLayer.TaskDL objTaskSql = new DataAccessLayer.TaskDL();
            if (Conversions.ToDouble(hdTaskNo.Value) == 0)
                strTreeId = ddlProjectList.SelectedItem.Value + ".";
            else
            {
                strTreeId = hdTreeId.Value;
            }

            int currentPageNumber = 1;
            //Get result sets from database
            objdt = new DataSet();
            // Page 1 is fetched first to learn Total_Pages from Tables[0] and to check for rows in
            // Tables[2].
            objdt = objTaskSql.SP_ExportEngineeringCostBreakUp_Reports(ProjectId, strTreeId, Builtuparea, currentPageNumber, SPName);
            if (objdt.Tables[2] != null && objdt.Tables[2].Rows.Count > 0)
            {
                int totalPages = Conversions.ToInteger(objdt.Tables[0].Rows[0]["Total_Pages"].ToString());
                ExportExcelFileList objExportFile = new ExportExcelFileList();
                ArrayList arrFile = new ArrayList();

                //For unique file name
                string filenamesuffix = System.DateTime.Now.Ticks.ToString();
                if (totalPages == 1)
                {
                    //Create worksheet document
                    arrFile = CustomSpreadsheetService.CreateExcelDocument(objdt, objdt.Tables[0].Rows[0]["ReportFileName"].ToString() + filenamesuffix + "_" + currentPageNumber.ToString("D5"), objdt.Tables[0].Rows[0]["LogoFilePath"].ToString());
                    if (Operators.ConditionalCompareObjectEqual(arrFile[0], true, false))
                    {
                        isSuccess = true;
                        objExportFile.FileNmae = Conversions.ToString(Operators.ConcatenateObject("Temp/", arrFile[1]));
                        exportExcelFileList.Add(objExportFile);
                    }
                    else
                    {
                        isSuccess = false;
                        msg = Conversions.ToString(arrFile[2]);
                    }

                }
                else
                {
                    // With several pages, each one is fetched and saved in turn, and the loop
                    // stops at the first failed save.
                    for (int i = 0; i <= totalPages - 1; i++)
                    {
                        objExportFile = new ExportExcelFileList();
                        objdt = objTaskSql.SP_ExportEngineeringCostBreakUp_Reports(ProjectId, strTreeId, Builtuparea, i + 1, SPName);
                        arrFile = CustomSpreadsheetService.CreateExcelDocument(objdt, objdt.Tables[0].Rows[0]["ReportFileName"].ToString() + filenamesuffix + "_" + (i + 1).ToString("D5"), objdt.Tables[0].Rows[0]["LogoFilePath"].ToString());
                        if (Operators.ConditionalCompareObjectEqual(arrFile[0], true, false))
                        {
                            isSuccess = true;
                            objExportFile.FileNmae = Conversions.ToString(Operators.ConcatenateObject("Temp/", arrFile[1]));
                            exportExcelFileList.Add(objExportFile);
                        }
                        else
                        {
                            isSuccess = false;
                            msg = Conversions.ToString(arrFile[2]);
                            break;
                        }

                    }


                }
                if (isSuccess)
                {
                    Excelresponse.IsSuccess = true;
                    Excelresponse.ExportExcelFileList = exportExcelFileList;
                }
                else
                    Excelresponse.IsSuccess = false;

            }

            else
            {
                Excelresponse.ClientMessage = "No Record";
                Excelresponse.IsSuccess = false;
            }
        }
        catch (Exception ex)
        {
            Excelresponse.IsSuccess = false;
            Excelresponse.ClientMessage = ex.Message.ToString();
        }

        ScriptManager.RegisterStartupScript(this, this.GetType(), "ajax", "ExportExcel(" + JsonConvert.SerializeObject(Excelresponse) + ");", true);
    }

    //split string per number of chunks
    private static IEnumerable<string> Split(string str, int chunkSize)
    {
        // Cuts the string into pieces of chunkSize, with a shorter last piece. For example, 10
        // characters with chunkSize 4 gives ceil(2.5) = 3 pieces of 4, 4 and 2 characters; an
        // empty string gives none.
        return Enumerable.Range(0, (int)(Math.Ceiling((double)str.Length / (double)chunkSize))).Select(i => str.Substring(i * chunkSize, Math.Min(chunkSize, str.Length - i * chunkSize)));
    }

    //build the startup script that opens the report url in a new window
    private static string OpenReportWindowScript(string url)
    {
        // The URL is JavaScript-string-encoded so quotes or backslashes in it cannot end the
        // single-quoted literal. The script tags are part of the returned text because the callers
        // register it without adding tags.
        return "<script language ='javascript' type ='text/javascript'>window.open('" + HttpUtility.JavaScriptStringEncode(url) + "', '_blank', 'toolbar=yes, scrollbars=yes, resizable=yes, top=0, left=0, width=1000, height=650');</script>";
    }

    //display reporttitle string
    private string EngReportTitlestring()
    {
        // Builds the title sent with reports 1 to 8. With Apply checked and one status chosen it
        // reads "Task : X - Having <type> Date Between <from> To <to>  And Task Status :
        // 'Started'"; without Apply it is just "Task : X".
        string reportTitledisplay = "";
        string TaskName = hdreporttitle.Value.Trim();
        if (chkApply.Checked)
        {
            reportTitledisplay = reportTitledisplay + "Task : " + TaskName;
            // Both dates are parsed and formatted again, so text that does not parse throws into
            // the print handler's catch.
            DateTime dtFromDate = System.Convert.ToDateTime(txtFromDate_TaskVar.Text);
            DateTime dtToDate = System.Convert.ToDateTime(txtToDate_TaskVar.Text);

            reportTitledisplay = reportTitledisplay + " - Having " + ddlDateType.SelectedItem.Text;
            reportTitledisplay = reportTitledisplay + " Date Between " + Conversions.ToString(dtFromDate) + " To " + Conversions.ToString(dtToDate) + "";

            string checkedItems = "";
            List<string> items = new List<string>();
            int count = 0;
            foreach (ListItem cb in chklistStatus.Items)
            {
                if (cb.Selected)
                {
                    // count counts every selected item, even one whose value matches none of the
                    // three labels, and it decides between ": " and "in(...)".
                    count = count + 1;
                    if (Operators.CompareString(cb.Value, "4", false) == 0)
                        items.Add("'Started'");
                    if (Operators.CompareString(cb.Value, "5", false) == 0)
                        items.Add("'Completed'");
                    if (Operators.CompareString(cb.Value, "1,2,3", false) == 0)
                        items.Add("'Non Started'");
                }

            }


            checkedItems = string.Join(",", items.ToArray());
            // One selection uses "Task Status : ...", several use "Task Status in(...)", and none
            // adds no status text.
            if (count == 1)
                reportTitledisplay = reportTitledisplay + "  And Task Status : " + checkedItems;
            if (count > 1)
                reportTitledisplay = reportTitledisplay + "  And Task Status in(" + checkedItems + ")";

        }
        else
        {
            reportTitledisplay = reportTitledisplay + "Task : " + TaskName;

        }
        return reportTitledisplay;
    }


    private string VarianceReportTitlestring()
    {
        // Like EngReportTitlestring, but with no "Task :" prefix and a single space before "And".
        // It returns an empty string when Apply is unchecked.
        string reportTitledisplay = "";
        string TaskName = hdreporttitle.Value.Trim();

        if (chkApply.Checked)
        {

            DateTime dtFromDate = System.Convert.ToDateTime(txtFromDate_TaskVar.Text);
            DateTime dtToDate = System.Convert.ToDateTime(txtToDate_TaskVar.Text);

            // The title starts with the date type text, for example "<type> Date Between <from> To
            // <to>".
            reportTitledisplay = reportTitledisplay + ddlDateType.SelectedItem.Text;
            reportTitledisplay = reportTitledisplay + " Date Between " + Conversions.ToString(dtFromDate) + " To " + Conversions.ToString(dtToDate) + "";

            string checkedItems = "";
            List<string> items = new List<string>();
            int count = 0;
            foreach (ListItem cb in chklistStatus.Items)
            {
                if (cb.Selected)
                {
                    count = count + 1;
                    if (Operators.CompareString(cb.Value, "4", false) == 0)
                        items.Add("'Started'");
                    if (Operators.CompareString(cb.Value, "5", false) == 0)
                        items.Add("'Completed'");
                    if (Operators.CompareString(cb.Value, "1,2,3", false) == 0)
                        items.Add("'Non Started'");
                }

            }


            checkedItems = string.Join(",", items.ToArray());
            // The same count rule as in EngReportTitlestring picks the single-status or list form
            // of the status text.
            if (count == 1)
                reportTitledisplay = reportTitledisplay + " And Task Status : " + checkedItems;
            if (count > 1)
                reportTitledisplay = reportTitledisplay + " And Task Status in(" + checkedItems + ")";

        }


        return reportTitledisplay;

    }
    #endregion
}
