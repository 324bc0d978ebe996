/*
 * Serves a page with a message element and a back button that sends the user to the library home
 * page. The btnBack setter moves the Click handler from any previous button to the new one, so
 * assigning a button wires its Click to btnBack_Click and detaches the earlier one.
 */
using System;
using System.Diagnostics;
using System.Web;
using System.Web.SessionState;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Data.SqlClient;
using System.Runtime.CompilerServices;

public class UnderConstration : Page, IRequiresSessionState
{
	[System.Runtime.CompilerServices.AccessedThroughProperty("lblMessage")]
	private HtmlGenericControl _lblMessage;
	
	[System.Runtime.CompilerServices.AccessedThroughProperty("btnBack")]
	private Button _btnBack;
	
	[DebuggerNonUserCode()]
	public UnderConstration() : base()
	{
	}
	
	protected virtual HtmlGenericControl lblMessage
	{
		[DebuggerNonUserCode()]
		get
		{
			return this._lblMessage;
		}
		
		[DebuggerNonUserCode(), MethodImpl(MethodImplOptions.Synchronized)]
		set
		{
			this._lblMessage = value;
		}
	}
	
	protected virtual Button btnBack
	{
		[DebuggerNonUserCode()]
		get
		{
			return this._btnBack;
		}
		
		[MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode()]
		set
		{
			// A fresh delegate still removes the old subscription, because delegates compare equal
			// by target and method.
			EventHandler handler = new EventHandler(this.btnBack_Click);
			if ((this._btnBack != null))
			{
				this._btnBack.Click -= handler;
			}
			this._btnBack = value;
			if ((this._btnBack != null))
			{
				this._btnBack.Click += handler;
			}
		}
	}
	
	protected global::System.Web.Profile.DefaultProfile Profile
	{
		get
		{
			return ((global::System.Web.Profile.DefaultProfile)(this.Context.Profile));
		}
	}
	
	protected global::ASP.global_asax ApplicationInstance
	{
		get
		{
			return ((global::ASP.global_asax)(this.Context.ApplicationInstance));
		}
	}
	
	protected void btnBack_Click(object sender, EventArgs e)
	{
		// Passing false skips ending the response, so the request finishes normally instead of
		// aborting the thread.
		this.Response.Redirect("~\\Master Library\\Home.aspx", false);
	}
}
