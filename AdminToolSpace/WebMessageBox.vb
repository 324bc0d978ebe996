Imports Microsoft.VisualBasic

''' <summary> 
''' Web based message box (alternate of VB msgbox in web environment) 
''' </summary> 
''' <remarks> 
''' To support VB msgbox in web, following technique was used. 
''' This class comprises of ShowMessageBox and ShowConfirmation functions. 
''' ShowMessageBox gets parameters as message, whether to support VB msgbox, what type of style to display (yes, no, cancel, exclamation etc) 
''' and a title, displays the message. 
''' 
''' ShowConfirmation gets parameters as message, calling page name (in this, page will get reloaded and will check for the response by window.confirm call). 
''' </remarks> 
Public Class WebMessageBox

    Public Shared Function ShowMessageBox(ByVal strMessage As String, ByVal supportVB As Boolean, ByVal style As MsgBoxStyle, Optional ByVal strTitle As String = "") As String
        If supportVB Then
            ' A double quote would end the VBScript string literal, so it becomes a single quote.
            strMessage = strMessage.Replace("""", "'")
            strMessage = strMessage.Replace(":", " ")
            'convert the strMessage into HTML and send this to the web service to display message 
            Return "<script language=""vbscript"" type=""text/vbscript"" >MsgBox """ & strMessage & """," + Convert.ToInt32(style).ToString() & ", """ + strTitle & """</script>"
        Else
            ' A single quote would close the JavaScript string literal and a backslash would start
            ' an escape sequence, so both are replaced.
            strMessage = strMessage.Replace("'", """")
            strMessage = strMessage.Replace("\", " ")
            strMessage = strMessage.Replace(":", " ")
            Return "<script>window.alert('" & strMessage & "')</script>"
        End If
    End Function

    ''' <summary>
    ''' Always uses the window.alert path, so the style and title are not shown.
    ''' </summary>
    Public Shared Function ShowMessageBox(ByVal strMessage As String) As String
        Return ShowMessageBox(strMessage, False, MsgBoxStyle.Exclamation)
    End Function

    ''' <summary>
    ''' Asks the user to confirm, then posts the first form to strPageName with Response=true or
    ''' Response=false in the query string. The page must contain a form, and strPageName must not
    ''' contain a single quote.
    ''' </summary>
    Public Shared Function ShowConfirmation(ByVal strMessage As String, ByVal strPageName As String) As String
        Dim strScript As String = Nothing
        strMessage = strMessage.Replace("'", """")
        ' Colons are removed here, whereas ShowMessageBox replaces them with spaces.
        strMessage = strMessage.Replace(":", "")
        strMessage = strMessage.Replace("\", " ")
        strScript = ""
        strScript += "<script>"
        strScript += "  var strResult = window.confirm('" & strMessage & "');"
        strScript += "  document.forms[0].action = '" & strPageName & "?Response='+ strResult + ''; "
        strScript += "  document.forms[0].submit(); "
        strScript += "</script>"
        Return strScript
    End Function

End Class
