' Fills the hdDev hidden field from the "Dev" app setting on first load and exposes the context
' profile and application instance as typed properties.
Imports System.Configuration

Partial Class UserControls_FileAttachment
    Inherits System.Web.UI.UserControl
    ''' <summary>
    ''' CType throws an InvalidCastException if the context profile is not a DefaultProfile.
    ''' </summary>
    Protected Shadows ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected Shadows ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Only an empty field is filled, so a value already posted back is kept.
        If Me.hdDev.Value = "" Then
            Me.hdDev.Value = ConfigurationManager.AppSettings("Dev").ToString()
        End If
    End Sub

End Class
