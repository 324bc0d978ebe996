/// <summary>
/// ASP.NET page with no handlers of its own; implementing IRequiresSessionState gives it read-write
/// session state, and two properties return the request's profile and application object as typed
/// values.
/// </summary>
public class Master_Library_SetBudgetLock : global::System.Web.UI.Page, global::System.Web.SessionState.IRequiresSessionState
{
    [global::System.Diagnostics.DebuggerNonUserCode]
    public Master_Library_SetBudgetLock()
    {
    }

    protected global::System.Web.Profile.DefaultProfile Profile
    {
        get
        {
            // The cast throws InvalidCastException if the request's profile is not a
            // DefaultProfile.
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
}
