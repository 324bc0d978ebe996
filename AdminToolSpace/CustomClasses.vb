' Helper checks for the web tool: one probes outbound web access, and two ask the data layer about
' license usage for a key, user and IP address, reducing the answer to a Boolean or a count. Each
' call creates its own DataAccess, so no state is kept between calls.
Imports System.Data
Imports System
Imports System.Linq
Imports System.Web
Imports DataAccessLayer
Imports Microsoft.VisualBasic

Public Class CustomClasses
    Public Shared Function CheckForInternetConnection() As Boolean
        Try
            Using client = New Net.WebClient()
                ' Opening the stream is the whole test; any DNS, network or HTTP exception lands
                ' in the catch and yields False.
                Using stream = client.OpenRead("http://www.google.com")
                    Return True
                End Using
            End Using
        Catch
            Return False
        End Try
    End Function



	Public Shared Function License_Usage_Type1(License_Key As String, User_Name As String, IPAddress As String, Optional BrowserFingerPrintKey As String = "") As Boolean
		Dim _DataAccess As New DataAccessLayer.DataAccess()
		Dim rueslt As Boolean = True
		'Check License_Usage
		Dim dsTables As DataSet = _DataAccess.License_Usage_Type1(License_Key, User_Name, IPAddress, BrowserFingerPrintKey)
		'check License_Usage limit
		If Not IsNothing(dsTables.Tables) Then
			' Returns True only when both of the first two tables are empty; a row in either one
			' makes the result False.
			If dsTables.Tables.Count > 0 Then
				If dsTables.Tables(0).Rows.Count > 0 Then
					rueslt = False
				End If
				If dsTables.Tables(1).Rows.Count > 0 Then
					rueslt = False
				End If
			End If
		End If
		Return rueslt
	End Function
    Public Shared Function License_Usage_Type2(License_Key As String, User_Name As String, IPAddress As String) As Integer
        Dim _DataAccess As New DataAccessLayer.DataAccess()
        Dim value As Integer = 0
        'Check License_Usage
        Dim dt As DataTable = _DataAccess.License_Usage_Type2(License_Key, User_Name, IPAddress)
        If dt.Rows.Count > 0 Then
            ' The count is read as text and converted, so "3" becomes 3; with no rows the result
            ' stays 0.
            value = CInt(dt.Rows(0)("License_Usage_Type2_Count").ToString())
        End If
        Return value
    End Function

End Class
