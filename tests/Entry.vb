Imports System.Data
Imports System.Data.SqlClient

''' <summary>
''' The seed's organisation, role and user, and the way into the module behind the licence check: Home.aspx with
''' the query Login.GetModuleURLQueryString builds (URLMessage.Encrypt), as the login hands over.
''' </summary>
Public Module Entry
    Public Const ConnectionString As String = "Data Source=127.0.0.1,1433;Initial Catalog=Highrise;User ID=sa;Password=highrise"
    Public Const UserId As String = "2b8d4f60-7c1e-4a93-b5d2-9e3f0a6c4b17"
    Public Const RoleId As String = "6f0e1c9a-3b7d-4e52-9a41-0c2d5e8f1a03"
    ''' <summary>The site's folder (Web/ of this checkout), where uploads and exports land.</summary>
    Public ReadOnly WebFolder As String = IO.Path.GetFullPath(IO.Path.Combine(IO.Path.GetDirectoryName(New Uri(GetType(Browser).Assembly.CodeBase).LocalPath), "..", "..", "Web"))

    Public Function ModuleQuery(Optional ByVal strUserName As String = "engineer", Optional ByVal strUserId As String = UserId,
                                Optional ByVal strRoleId As String = RoleId, Optional ByVal strLogId As String = "1") As String
        Return New AdminToolSpace.URLMessage("").Encrypt("username=" & strUserName & "&RoleId=" & strRoleId & "&RoleName=Engineer&GUID=1&UserId=" & strUserId &
            "&LogID=" & strLogId & "&Modules=101;103&LicenseKey=UNLICENSED&Currency=INR&Time=" & DateTime.Now.ToString() &
            "&Group_Code=HR01&BrowserFingerPrintKey=tests&IPAddress=127.0.0.1&MachineName=localhost&Browser=Tests")
    End Function

    ''' <summary>A browser that has entered the module as the seed's user.</summary>
    Public Function EnterModule() As Browser
        Dim objBrowser As New Browser()
        objBrowser.Open("Master%20Library/Home.aspx" & ModuleQuery())
        Return objBrowser
    End Function

    ''' <summary>Runs SQL with parameters ("@Name", value, ...) against the site's database and returns the first table.</summary>
    Public Function Query(ByVal strSql As String, ByVal ParamArray arrParameters() As Object) As DataTable
        Using objConnection As New SqlConnection(ConnectionString)
            Dim objCommand As New SqlCommand(strSql, objConnection)
            For i As Integer = 0 To arrParameters.Length - 1 Step 2
                objCommand.Parameters.AddWithValue(CStr(arrParameters(i)), arrParameters(i + 1))
            Next
            Dim dtResult As New DataTable()
            Using objAdapter As New SqlDataAdapter(objCommand)
                objAdapter.Fill(dtResult)
            End Using
            Return dtResult
        End Using
    End Function
End Module
