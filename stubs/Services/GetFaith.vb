' Stand-in for the GetFaith licence-server client. CheckKey always refuses: it answers the JSON the login
' page reads, with valid = false and a message.
Namespace GetFaith

    Public Class GetFaith

        Public Function CheckKey(ByVal LicenseKey As String, ByVal Guid As String, ByVal InstallationId As String, ByVal ProductId As Integer) As String
            Return "{""valid"":false,""message"":""The licence server is not available on this machine; the licence key was not accepted."",""Modules"":"""",""License_Type"":0,""ConcurrencyCount"":0}"
        End Function

    End Class

End Namespace
