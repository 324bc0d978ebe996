' Stand-in for the error-log web service that AlertService's ErrorLogService client calls (SOAP, http://tempuri.org/):
' WriteErrorLog records the ErrorMessage it receives in the database and answers True.
Imports System.Configuration
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.Services

<WebService(Namespace:="http://tempuri.org/")>
<WebServiceBinding(Name:="ErrorLogServiceSoap", ConformsTo:=WsiProfiles.BasicProfile1_1)>
Public Class ErrorLogService
    Inherits WebService

    <WebMethod()>
    Public Function WriteErrorLog(ByVal objErrorDetails As ErrorMessage, ByVal userState As Object) As Boolean
        Using objConnection As New SqlConnection(ConfigurationManager.ConnectionStrings("ApplicationServices").ConnectionString)
            Dim objCommand As New SqlCommand("SP_Web_ErrorLog_Write", objConnection)
            objCommand.CommandType = CommandType.StoredProcedure
            objCommand.Parameters.AddWithValue("@ErrorMessageDescription", If(objErrorDetails.ErrorMessageDescription, ""))
            objCommand.Parameters.AddWithValue("@ProductName", If(objErrorDetails.ProductName, ""))
            objCommand.Parameters.AddWithValue("@ProductVersion", If(objErrorDetails.ProductVersion, ""))
            objCommand.Parameters.AddWithValue("@ModuleName", If(objErrorDetails.ModuleName, ""))
            objCommand.Parameters.AddWithValue("@ModuleVersion", If(objErrorDetails.ModuleVersion, ""))
            objCommand.Parameters.AddWithValue("@ErrorMessageDate", objErrorDetails.ErrorMessageDate)
            objCommand.Parameters.AddWithValue("@ErrorHostAddress", If(objErrorDetails.ErrorHostAddress, ""))
            objConnection.Open()
            objCommand.ExecuteScalar()
        End Using
        Return True
    End Function

End Class

' The message the client sends; element names and order as in the client's ErrorMessage.
<Serializable()>
<System.Xml.Serialization.XmlType(Namespace:="http://tempuri.org/")>
Public Class ErrorMessage
    Public Property ErrorMessageID As Integer
    Public Property ErrorMessageDescription As String
    Public Property ProductName As String
    Public Property ProductVersion As String
    Public Property ModuleName As String
    Public Property ModuleVersion As String
    Public Property ErrorMessageDate As DateTime
    Public Property ErrorHostAddress As String
End Class
