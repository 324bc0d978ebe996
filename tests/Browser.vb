Imports System.Collections.Generic
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Web

''' <summary>
''' Drives the running site (scripts/start) the way a browser does: cookies, redirects followed one by one, and
''' form posts that send back the page's hidden fields (__VIEWSTATE, __EVENTVALIDATION), inputs and selects.
''' </summary>
Public Class Browser
    ''' <summary>
    ''' Base address for Open: a relative path such as "Transactions/budgetentry.aspx" is resolved
    ''' against it, while an absolute URL passed to Open replaces it entirely.
    ''' </summary>
    Public Const Site As String = "http://127.0.0.1:8080/highrise/"

    ''' <summary>
    ''' One container serves every request this Browser sends, so session and login cookies set by
    ''' one response go with all later ones; a new Browser starts a new session.
    ''' </summary>
    Public ReadOnly Cookies As New CookieContainer()
    ''' <summary>
    ''' Holds the absolute URL of each Location followed by the last Open or post, in order. Send
    ''' clears it first, so it is empty when the answer came without a redirect.
    ''' </summary>
    Public ReadOnly Redirects As New List(Of String)
    ''' <summary>
    ''' Url, Body and Status describe the last response of the last redirect chain. FormAction
    ''' resolves the form's action against Url, and AsyncPostBack writes the patched full page back
    ''' into Body.
    ''' </summary>
    Public Property Url As String
    Public Property Body As String
    Public Property Status As Integer
    ''' <summary>
    ''' True only while AsyncPostBack's request is in flight, so Send adds the partial-postback
    ''' header to that request alone.
    ''' </summary>
    Private blnAsync As Boolean

    ''' <summary>
    ''' Always a GET with no body; the page it returns also stays in Body, where the next Post reads
    ''' its form.
    ''' </summary>
    Public Function Open(ByVal strUrl As String) As String
        Return Send("GET", New Uri(New Uri(Site), strUrl).ToString(), Nothing, Nothing)
    End Function

    ''' <summary>Posts the current page's form with its fields, the given ones set or added ("name", "value", ...).</summary>
    Public Function Post(ByVal ParamArray arrFields() As String) As String
        ' Fields come from FormFields, so the page's hidden fields, checked boxes and selected
        ' options are sent with the caller's values laid over them. Names and values are
        ' URL-encoded, so the "$" in a control name travels as %24.
        Dim sbData As New StringBuilder()
        For Each objField As KeyValuePair(Of String, String) In FormFields(arrFields)
            If sbData.Length > 0 Then sbData.Append("&")
            sbData.Append(HttpUtility.UrlEncode(objField.Key)).Append("=").Append(HttpUtility.UrlEncode(objField.Value))
        Next
        ' The target is the current page's form action, resolved against the URL that produced the
        ' page.
        Return Send("POST", FormAction(), Encoding.UTF8.GetBytes(sbData.ToString()), "application/x-www-form-urlencoded")
    End Function

    ''' <summary>Posts the current page's form as multipart/form-data with one file in the given file input.</summary>
    Public Function PostFile(ByVal strFileField As String, ByVal strFileName As String, ByVal arrContent As Byte(), ByVal ParamArray arrFields() As String) As String
        ' Ticks make the boundary differ from call to call; the same text separates every part
        ' below and closes the body.
        Dim strBoundary As String = "----TestsBoundary" & DateTime.Now.Ticks
        Using objStream As New MemoryStream()
            ' Text parts are written as UTF-8 into the same stream as the raw file bytes, so all
            ' parts stay in the order written.
            Dim objWrite As Action(Of String) = Sub(strText)
                                                    Dim arrText As Byte() = Encoding.UTF8.GetBytes(strText)
                                                    objStream.Write(arrText, 0, arrText.Length)
                                                End Sub
            For Each objField As KeyValuePair(Of String, String) In FormFields(arrFields)
                ' Each field is one part, with its value written as is rather than URL-encoded.
                objWrite("--" & strBoundary & vbCrLf & "Content-Disposition: form-data; name=""" & objField.Key & """" & vbCrLf & vbCrLf & objField.Value & vbCrLf)
            Next
            ' FormFields skips file inputs, so this part, written after all fields, is the only
            ' one for strFileField; its content type is the same whatever the file name.
            objWrite("--" & strBoundary & vbCrLf & "Content-Disposition: form-data; name=""" & strFileField & """; filename=""" & strFileName & """" & vbCrLf &
                     "Content-Type: application/octet-stream" & vbCrLf & vbCrLf)
            objStream.Write(arrContent, 0, arrContent.Length)
            ' The closing boundary carries a trailing "--" and starts on a line of its own after
            ' the file bytes.
            objWrite(vbCrLf & "--" & strBoundary & "--" & vbCrLf)
            ' ToArray is taken inside the Using, before the stream is disposed.
            Return Send("POST", FormAction(), objStream.ToArray(), "multipart/form-data; boundary=" & strBoundary)
        End Using
    End Function

    ''' <summary>Posts back as a link button or other control does through __doPostBack.</summary>
    Public Function PostBack(ByVal strTarget As String, ByVal strArgument As String, ByVal ParamArray arrFields() As String) As String
        ' The event pair is added after the caller's fields, and FormFields applies pairs in
        ' order. These two values therefore win over the page's hidden __EVENTTARGET and
        ' __EVENTARGUMENT and over any same-named pair the caller passed.
        Dim lstFields As New List(Of String)(arrFields)
        lstFields.AddRange({"__EVENTTARGET", strTarget, "__EVENTARGUMENT", strArgument})
        Return Post(lstFields.ToArray())
    End Function

    ''' <summary>
    ''' Posts back as a control inside an UpdatePanel does in a browser (a partial postback): the answer's panels and
    ''' hidden fields replace those of the current page, as the page's script does; the rest of the page stays as it was.
    ''' With strArgument Nothing, strTarget is a button whose name and value are among arrFields.
    ''' </summary>
    Public Function AsyncPostBack(ByVal strPanel As String, ByVal strTarget As String, ByVal strArgument As String, ByVal ParamArray arrFields() As String) As String
        ' Send replaces Body with the delta answer, so the full page is kept here and patched
        ' below.
        Dim strPage As String = Body
        Dim lstFields As New List(Of String)(arrFields)
        ' The script manager field names the panel and the control as "panel|target", and
        ' __ASYNCPOST marks the post as partial. The field name expects the master page's script
        ' manager to be ctl00$ScriptManager1.
        lstFields.AddRange({"ctl00$ScriptManager1", strPanel & "|" & strTarget, "__ASYNCPOST", "true"})
        ' Reset in Finally so a failing request does not leave the header on later requests.
        blnAsync = True
        Try
            ' With no argument, Post sends the button's own name and value from arrFields.
            ' Otherwise PostBack sets the event target and argument.
            If strArgument Is Nothing Then Post(lstFields.ToArray()) Else PostBack(strTarget, strArgument, lstFields.ToArray())
        Finally
            blnAsync = False
        End Try
        ' The delta is walked from intAt, while Body goes back to the saved page so each entry
        ' patches it in place.
        Dim strDelta As String = Body, intAt As Integer = 0
        Body = strPage
        While intAt < strDelta.Length
            ' Each entry is "length|type|id|content|".
            Dim arrEntry() As String = strDelta.Substring(intAt).Split({"|"c}, 4)
            Dim strContent As String = arrEntry(3).Substring(0, CInt(arrEntry(0)))
            ' Advances past the three header parts, the content and the four pipes: for the entry
            ' above, 1 + 11 + 11 + 5 + 4 = 32 characters.
            intAt += arrEntry(0).Length + arrEntry(1).Length + arrEntry(2).Length + strContent.Length + 4
            ' The panel's div must be in the saved page. Its new content replaces everything
            ' between the end of its opening tag and its matching close tag.
            If arrEntry(1) = "updatePanel" Then
                ' The panel's div ends at the first </div> with nothing left open; a </div> with no <div> open in its table
                ' cell (the tree's nodes end in one) is dropped, as browsers do.
                Dim intStart As Integer = Body.IndexOf(">", Body.IndexOf("<div id=""" & arrEntry(2) & """")) + 1, stkOpen As New Stack(Of String)
                ' Tags are matched from intStart in the page as it was; the loop exits after its
                ' one replacement, so the changed Body is never scanned. For "<div>a</div></div>",
                ' the first div is pushed and popped, then the second </div> meets an empty stack
                ' and marks the panel's end.
                For Each objTag As Match In New Regex("<(/?)(div|td)\b").Matches(Body, intStart)
                    Dim strTag As String = objTag.Groups(2).Value
                    If objTag.Groups(1).Value = "" Then
                        stkOpen.Push(strTag)
                    ElseIf stkOpen.Count = 0 Then
                        Body = Body.Substring(0, intStart) & strContent & Body.Substring(objTag.Index)
                        Exit For
                    ElseIf stkOpen.Peek() = strTag Then
                        stkOpen.Pop()
                    ElseIf strTag = "td" Then
                        Do While stkOpen.Pop() <> "td"
                        Loop
                    End If
                Next
            ElseIf arrEntry(1) = "hiddenField" Then
                ' The value is attribute-encoded so quotes in the content cannot end the
                ' attribute; FormFields decodes it again when the next post reads the page.
                Dim strInput As String = "<input type=""hidden"" name=""" & arrEntry(2) & """ id=""" & arrEntry(2) & """ value=""" & HttpUtility.HtmlAttributeEncode(strContent) & """>"
                ' The old input is found by its id. An existing field is replaced where it stands,
                ' and a new one goes just before </form> so the next Post sends it.
                Dim objOld As Match = Regex.Match(Body, "<input[^>]*id=""" & Regex.Escape(arrEntry(2)) & """[^>]*>")
                Body = If(objOld.Success, Body.Remove(objOld.Index, objOld.Length).Insert(objOld.Index, strInput), Body.Replace("</form>", strInput & "</form>"))
            End If
        End While
        ' Entries of any other type are skipped; the value returned is the patched page, not the
        ' delta.
        Return Body
    End Function

    Private Function FormAction() As String
        ' The action comes from the first form tag and is HTML-decoded, so "&amp;" in its query
        ' becomes "&"; without an action attribute the empty string resolves to Url itself.
        Dim strAction As String = HttpUtility.HtmlDecode(Regex.Match(Body, "<form[^>]*action=""([^""]*)""").Groups(1).Value)
        Return New Uri(New Uri(Url), strAction).ToString()
    End Function

    ''' <summary>
    ''' Builds name-to-value pairs as a browser would submit the page, then lays the caller's pairs
    ''' over them. A later write to the same name wins, so a checked radio later in the page
    ''' replaces an earlier one.
    ''' </summary>
    Private Function FormFields(ByVal arrFields() As String) As Dictionary(Of String, String)
        Dim dicFields As New Dictionary(Of String, String)
        For Each objInput As Match In Regex.Matches(Body, "<input[^>]*>")
            Dim strType As String = Attribute(objInput.Value, "type").ToLower()
            Dim strName As String = Attribute(objInput.Value, "name")
            ' Buttons and file inputs are never sent from the page. A clicked button's name, or
            ' name.x and name.y for an image button, must come from the caller, and a file from
            ' PostFile.
            If strName = "" OrElse strType = "submit" OrElse strType = "image" OrElse strType = "button" OrElse strType = "file" Then Continue For
            ' A checkbox or radio counts as checked when the text "checked" appears anywhere in
            ' its tag.
            If (strType = "checkbox" OrElse strType = "radio") AndAlso Not objInput.Value.Contains("checked") Then Continue For
            ' A checked checkbox with no value attribute is sent as "on", as browsers do.
            dicFields(strName) = If(strType = "checkbox" AndAlso Attribute(objInput.Value, "value") = "", "on", Attribute(objInput.Value, "value"))
        Next
        For Each objSelect As Match In Regex.Matches(Body, "<select[^>]*name=""([^""]*)""[^>]*>(.*?)</select>", RegexOptions.Singleline)
            ' The selected option must carry "selected" before its value attribute, the order
            ' ASP.NET renders. With none selected, the first option with a value is sent, as a
            ' single select does in a browser.
            Dim objOption As Match = Regex.Match(objSelect.Groups(2).Value, "<option[^>]*selected[^>]*value=""([^""]*)""")
            If Not objOption.Success Then objOption = Regex.Match(objSelect.Groups(2).Value, "<option[^>]*value=""([^""]*)""")
            If objOption.Success Then dicFields(HttpUtility.HtmlDecode(objSelect.Groups(1).Value)) = HttpUtility.HtmlDecode(objOption.Groups(1).Value)
        Next
        For Each objArea As Match In Regex.Matches(Body, "<textarea[^>]*name=""([^""]*)""[^>]*>(.*?)</textarea>", RegexOptions.Singleline)
            dicFields(HttpUtility.HtmlDecode(objArea.Groups(1).Value)) = HttpUtility.HtmlDecode(objArea.Groups(2).Value)
        Next
        ' arrFields alternate name and value, and an odd count throws at the last name. A name
        ' given here is sent even when the page has no such field.
        For i As Integer = 0 To arrFields.Length - 1 Step 2
            dicFields(arrFields(i)) = arrFields(i + 1)
        Next
        Return dicFields
    End Function

    ''' <summary>
    ''' Needs whitespace before the name and a double-quoted value. A missing attribute gives "",
    ''' because a failed match's group value is empty.
    ''' </summary>
    Private Shared Function Attribute(ByVal strTag As String, ByVal strName As String) As String
        Return HttpUtility.HtmlDecode(Regex.Match(strTag, "\s" & strName & "=""([^""]*)""").Groups(1).Value)
    End Function

    ''' <summary>
    ''' Sends one request and follows redirects by hand, up to 11 requests in all, setting cookies,
    ''' agent and body anew on each hop.
    ''' </summary>
    Private Function Send(ByVal strMethod As String, ByVal strUrl As String, ByVal arrData As Byte(), ByVal strContentType As String) As String
        Redirects.Clear()
        For intHop As Integer = 0 To 10
            Dim objRequest As HttpWebRequest = CType(WebRequest.Create(strUrl), HttpWebRequest)
            objRequest.Method = strMethod
            objRequest.CookieContainer = Cookies
            ' Following by hand records each hop in Redirects and turns a redirected POST into a
            ' bodiless GET, as browsers do.
            objRequest.AllowAutoRedirect = False
            ' 300000 ms, five minutes per request.
            objRequest.Timeout = 300000
            objRequest.UserAgent = "Mozilla/5.0 (X11; Linux x86_64) Tests"
            ' Asks for the delta answer that AsyncPostBack parses, instead of a full page.
            If blnAsync Then objRequest.Headers("X-MicrosoftAjax") = "Delta=true"
            If arrData IsNot Nothing Then
                objRequest.ContentType = strContentType
                ' ContentLength has to be set before GetRequestStream is called.
                objRequest.ContentLength = arrData.Length
                Using objStream As Stream = objRequest.GetRequestStream()
                    objStream.Write(arrData, 0, arrData.Length)
                End Using
            End If
            Dim objResponse As HttpWebResponse
            ' GetResponse throws a WebException for 4xx and 5xx answers. When that exception
            ' carries the response, it is read like any other so tests can check Status and Body;
            ' failures with no response still throw.
            Try
                objResponse = CType(objRequest.GetResponse(), HttpWebResponse)
            Catch ex As WebException When ex.Response IsNot Nothing
                objResponse = CType(ex.Response, HttpWebResponse)
            End Try
            Using objResponse
                ' Set on every hop, so after a chain they describe its last response.
                Status = CInt(objResponse.StatusCode)
                Url = strUrl
                Using objReader As New StreamReader(objResponse.GetResponseStream())
                    Body = objReader.ReadToEnd()
                End Using
                ' Any status outside 300–399 ends the chain. A 3xx answer's Location is resolved
                ' against the URL just requested, so relative Location headers work.
                If Status < 300 OrElse Status >= 400 Then Return Body
                strUrl = New Uri(New Uri(strUrl), objResponse.Headers("Location")).ToString()
                Redirects.Add(strUrl)
                strMethod = "GET"
                arrData = Nothing
            End Using
        Next
        ' Reached only after 11 redirects in a row: the last 3xx answer is returned, with Status
        ' still 3xx.
        Return Body
    End Function
End Class
