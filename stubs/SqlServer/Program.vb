' Stands in for Microsoft SQL Server: listens on 127.0.0.1 (port from the command line, 1433 by default) and
' serves each TDS connection on its own thread, handing every request on to MariaDB (MARIADB_HOST, MARIADB_PORT,
' MARIADB_USER, MARIADB_PASSWORD; defaults root on 127.0.0.1:3306 without password).
' A procedure's OUT parameter p_ReturnValue is sent as its return status (RETURNSTATUS); a BINARY(16) column as uniqueidentifier.
' sp_executesql (a text command with parameters) runs its statement as it is.
Imports System.Globalization
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports MySqlConnector

Module Program

    Private Function Setting(ByVal strName As String, ByVal strDefault As String) As String
        Dim strValue As String = Environment.GetEnvironmentVariable(strName)
        Return If(String.IsNullOrEmpty(strValue), strDefault, strValue)
    End Function

    Sub Main(ByVal args As String())
        CultureInfo.DefaultThreadCurrentCulture = CultureInfo.InvariantCulture
        Dim intPort As Integer = If(args.Length > 0, CInt(args(0)), 1433)
        Dim objBuilder As New MySqlConnectionStringBuilder()
        objBuilder.Server = Setting("MARIADB_HOST", "127.0.0.1")
        objBuilder.Port = CUInt(Setting("MARIADB_PORT", "3306"))
        objBuilder.UserID = Setting("MARIADB_USER", "root")
        objBuilder.Password = Setting("MARIADB_PASSWORD", "")
        objBuilder.AllowUserVariables = True
        objBuilder.GuidFormat = MySqlGuidFormat.None

        Dim objListener As New TcpListener(IPAddress.Loopback, intPort)
        objListener.Start()
        Console.WriteLine("SQL Server stand-in on 127.0.0.1:" & intPort & ", MariaDB " & objBuilder.Server & ":" & objBuilder.Port)
        Do
            Dim objSession As New TdsSession(objListener.AcceptTcpClient(), objBuilder.ConnectionString)
            Dim objThread As New Thread(AddressOf objSession.Run)
            objThread.IsBackground = True
            objThread.Start()
        Loop
    End Sub

End Module
