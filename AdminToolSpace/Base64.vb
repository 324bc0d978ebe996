Imports System.Text

Public Class Base64
    Public Shared Function Base64Encode(ByVal strText As String) As String
        ' Text is UTF-8 encoded before Base64, and a Nothing argument throws.
        Return Convert.ToBase64String(Encoding.UTF8.GetBytes(strText))
    End Function
End Class
