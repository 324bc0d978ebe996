Imports System.Collections.Generic
Imports System.Web

''' <summary>
''' The query string that the login hands to a module: Encrypt turns "name=value&amp;..." into "?" and the
''' EncryptDecryptQueryString cipher of it; New() reads it back from the current request's query.
''' Names are compared without case (the login writes username, the module reads UserName).
''' </summary>
Public Class URLMessage
    Private ReadOnly mParams As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

    Public Sub New()
        Me.New(HttpContext.Current.Request.QueryString.ToString())
    End Sub

    Public Sub New(ByVal strMessage As String)
        If String.IsNullOrEmpty(strMessage) Then Exit Sub
        Dim strPlain As String = New EncryptDecryptQueryString().Decrypt(strMessage.TrimStart("?"c))
        For Each strPair As String In strPlain.Split("&"c)
            Dim intPos As Integer = strPair.IndexOf("="c)
            If intPos > 0 Then mParams(strPair.Substring(0, intPos).Trim()) = strPair.Substring(intPos + 1)
        Next
    End Sub

    Public Function Encrypt(ByVal strMessage As String) As String
        Return "?" & New EncryptDecryptQueryString().Encrypt(strMessage)
    End Function

    Public Function GetParam(ByVal strName As String, ByVal objDefault As Object) As Object
        If mParams.ContainsKey(strName) Then Return mParams(strName)
        Return objDefault
    End Function
End Class
