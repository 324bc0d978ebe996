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

    ''' <summary>A name of its own for the run: strName and a number from the clock.</summary>
    Public Function Unique(ByVal strName As String) As String
        Return strName & " " & (DateTime.Now.Ticks Mod 100000000).ToString()
    End Function

    ''' <summary>A number of its own for the run, from the clock.</summary>
    Public Function UniqueNo() As Integer
        Return 100000 + CInt(DateTime.Now.Ticks \ 10000 Mod 800000000)
    End Function

    ''' <summary>Runs an INSERT with parameters and returns the new row's id.</summary>
    Public Function NewId(ByVal strSql As String, ByVal ParamArray arrParameters() As Object) As Integer
        Return CInt(Query(strSql & "; SELECT LAST_INSERT_ID()", arrParameters).Rows(0)(0))
    End Function

    ''' <summary>The first value of the first row, or Nothing where there is no row.</summary>
    Public Function Scalar(ByVal strSql As String, ByVal ParamArray arrParameters() As Object) As Object
        Dim dtResult As DataTable = Query(strSql, arrParameters)
        Return If(dtResult.Rows.Count = 0, Nothing, dtResult.Rows(0)(0))
    End Function

    ''' <summary>A project of the seed's organisation on library 1.</summary>
    Public Function NewProject(ByVal strName As String) As Integer
        Return NewId("INSERT INTO Project_Master (Projnm, Lib_No, GUID) VALUES (@n, 1, 1)", "@n", strName)
    End Function

    ''' <summary>A task or group (intType) of the project under intParent, its tree id the project's number and strTree.</summary>
    Public Function NewTask(ByVal intProjNo As Integer, ByVal intParent As Integer, ByVal strTree As String, ByVal strName As String, ByVal intType As Integer,
                            Optional ByVal decVol As Decimal = 0, Optional ByVal intLibTask As Integer = 0) As Integer
        Return NewId("INSERT INTO Project_Task (Projno, Parent, Tree_Id, TaskNm, Task_Type, VolOfWork, Lib_Task_No) VALUES (@p, @g, CONCAT(@p, @t), @n, @y, @v, @l)",
                     "@p", intProjNo, "@g", intParent, "@t", strTree, "@n", strName, "@y", intType, "@v", decVol, "@l", intLibTask)
    End Function

    ''' <summary>Posts JSON to a page method or script service as the page's script does, with the browser's cookies; returns the answer.</summary>
    Public Function PostJson(ByVal objBrowser As Browser, ByVal strUrl As String, ByVal strJson As String) As String
        Dim objClient As New Net.WebClient()
        objClient.Headers(Net.HttpRequestHeader.ContentType) = "application/json; charset=utf-8"
        objClient.Headers(Net.HttpRequestHeader.Cookie) = objBrowser.Cookies.GetCookieHeader(New Uri(Browser.Site))
        Return objClient.UploadString(Browser.Site & strUrl, strJson)
    End Function

    ''' <summary>Calls a page method as the page's script does: its "d" value, a string unescaped, anything else as JSON text.</summary>
    Public Function PageMethod(ByVal objBrowser As Browser, ByVal strUrl As String, ByVal strJson As String) As String
        Dim strResult As String = PostJson(objBrowser, strUrl, strJson)
        Dim objString As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(strResult, "^\{""d"":""(.*)""\}$", Text.RegularExpressions.RegexOptions.Singleline)
        If objString.Success Then Return Text.RegularExpressions.Regex.Unescape(objString.Groups(1).Value)
        Return Text.RegularExpressions.Regex.Match(strResult, "^\{""d"":(.*)\}$", Text.RegularExpressions.RegexOptions.Singleline).Groups(1).Value
    End Function
End Module
