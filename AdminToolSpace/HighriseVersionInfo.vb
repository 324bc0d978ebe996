''' <summary>
''' Holds the product title, company, version and build number as shared properties with defaults;
''' they are read without an instance and can be set at run time.
''' </summary>
Public Class HighriseVersionInfo

    Public Shared Property Title() As String = "Highrise Engineering"
    Public Shared Property Description() As String = ""
    Public Shared Property Company() As String = "Dordezo Infotech Pvt. Ltd."
    Public Shared Property CopyRight() As String = ""
    Public Shared Property ModuleVersion() As String = "14.0.17"
    Public Shared Property BuildNumber() As Integer = 22
End Class
