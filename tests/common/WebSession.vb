Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Web

''' <summary>
''' A browser-like session for the page tests: keeps cookies, follows redirects and posts a
''' page's form back with every field as the page rendered it (view state, event validation,
''' text boxes, checked boxes, selected options), overridden by the fields a test gives.
''' </summary>
Public Class WebSession
    Public ReadOnly BaseUrl As String
    ''' <summary>
    ''' Every request uses this one container, so session and authentication cookies carry over
    ''' between Get and PostBack calls.
    ''' </summary>
    Public ReadOnly Cookies As New CookieContainer()
    ''' <summary>
    ''' Html, Url and Status describe the last response and each SendOnce overwrites them. PostBack
    ''' reads its form from Html and resolves the action against Url, so it always acts on the page
    ''' fetched last.
    ''' </summary>
    Public Html As String = ""
    Public Url As String = ""
    Public Status As Integer

    Public Sub New(ByVal baseUrl As String)
        Me.BaseUrl = baseUrl.TrimEnd("/"c) & "/"
    End Sub

    ''' <summary>
    ''' A Nothing body makes SendOnce send a GET.
    ''' </summary>
    Public Function [Get](ByVal path As String) As String
        Return Send(Absolute(path), Nothing)
    End Function

    ''' <summary>Posts the current page's form back; eventTarget names a link button or an AutoPostBack control.</summary>
    Public Function PostBack(ByVal fields As IDictionary(Of String, String), Optional ByVal eventTarget As String = "", Optional ByVal eventArgument As String = "") As String
        ' Starts from the fields as the page rendered them. A test value then overrides a field,
        ' and a Nothing value removes it, for example to post a box as unchecked.
        Dim form As Dictionary(Of String, String) = FormFields(Html)
        ' These replace any hidden __EVENTTARGET the page rendered, so an earlier postback's
        ' target is not sent again.
        form("__EVENTTARGET") = eventTarget
        form("__EVENTARGUMENT") = eventArgument
        If fields IsNot Nothing Then
            For Each kv As KeyValuePair(Of String, String) In fields
                If kv.Value Is Nothing Then form.Remove(kv.Key) Else form(kv.Key) = kv.Value
            Next
        End If
        ' The action is HTML-decoded and resolved against the current URL, so
        ' "Page.aspx?a=1&amp;b=2" becomes an absolute URL. With no action, the form posts to Url
        ' itself.
        Dim action As Match = Regex.Match(Html, "<form[^>]*action=""([^""]*)""", RegexOptions.IgnoreCase)
        Dim target As String = Url
        If action.Success AndAlso action.Groups(1).Value <> "" Then target = New Uri(New Uri(Url), HttpUtility.HtmlDecode(action.Groups(1).Value)).ToString()
        Dim body As New StringBuilder()
        For Each kv As KeyValuePair(Of String, String) In form
            If body.Length > 0 Then body.Append("&")
            body.Append(HttpUtility.UrlEncode(kv.Key)).Append("=").Append(HttpUtility.UrlEncode(kv.Value))
        Next
        Return Send(target, body.ToString())
    End Function

    ''' <summary>Name of the control whose id (or name) ends with the given server ID.</summary>
    Public Function FieldName(ByVal serverId As String) As String
        ' Takes the first name that is exactly serverId or ends in "$" plus serverId, as naming
        ' containers render it: "ctl00$Main$txtTo" for "txtTo".
        Dim m As Match = Regex.Match(Html, "name=""([^""]*\$" & Regex.Escape(serverId) & "|" & Regex.Escape(serverId) & ")""")
        If Not m.Success Then Throw New Exception("no field " & serverId & " on " & Url)
        Return m.Groups(1).Value
    End Function

    Private Function Absolute(ByVal path As String) As String
        ' Any path beginning with "http" counts as already absolute.
        If path.StartsWith("http") Then Return path
        Return BaseUrl & path.TrimStart("/"c)
    End Function

    ''' <summary>Sends the request again while the site is restarting (it restarts itself after a web.config save): the server then answers 502 or reports an unloaded AppDomain.</summary>
    Private Function Send(ByVal target As String, ByVal body As String) As String
        ' Tries at most 30 times, one second apart. After the last attempt it returns whatever
        ' page came back.
        For attempt As Integer = 1 To 30
            SendOnce(target, body)
            ' A 500 is below 502, so an ordinary server error is returned at once rather than
            ' retried.
            If Status < 502 AndAlso Not Html.Contains("AppDomainUnloadedException") Then Exit For
            Threading.Thread.Sleep(1000)
            ' a redirect that the restart broke is followed again, not the form posted twice
            If Url <> target Then target = Url : body = Nothing
        Next
        Return Html
    End Function

    Private Function SendOnce(ByVal target As String, ByVal body As String) As String
        Dim req As HttpWebRequest = CType(WebRequest.Create(target), HttpWebRequest)
        req.CookieContainer = Cookies
        ' With redirects followed, ResponseUri is the final address, and Send compares it with
        ' target to spot a redirect.
        req.AllowAutoRedirect = True
        req.Timeout = 120000
        If body IsNot Nothing Then
            req.Method = "POST"
            req.ContentType = "application/x-www-form-urlencoded"
            Dim data As Byte() = Encoding.UTF8.GetBytes(body)
            req.ContentLength = data.Length
            Using s As IO.Stream = req.GetRequestStream()
                s.Write(data, 0, data.Length)
            End Using
        End If
        Dim resp As HttpWebResponse
        Try
            resp = CType(req.GetResponse(), HttpWebResponse)
        Catch ex As WebException When ex.Response IsNot Nothing
            resp = CType(ex.Response, HttpWebResponse)
        End Try
        Using resp
            Status = CInt(resp.StatusCode)
            Url = resp.ResponseUri.ToString()
            Using r As New IO.StreamReader(resp.GetResponseStream())
                Html = r.ReadToEnd()
            End Using
        End Using
        Return Html
    End Function

    Public Shared Function FormFields(ByVal html As String) As Dictionary(Of String, String)
        Dim form As New Dictionary(Of String, String)
        For Each m As Match In Regex.Matches(html, "<input\b[^>]*>", RegexOptions.IgnoreCase)
            Dim name As String = Attr(m.Value, "name")
            If name Is Nothing Then Continue For
            ' An input with no type counts as text.
            Dim type As String = If(Attr(m.Value, "type"), "text").ToLower()
            ' Buttons are never posted by themselves; a test that needs one passes it in fields.
            If type = "submit" OrElse type = "image" OrElse type = "button" Then Continue For
            ' Boxes that are not checked are left out, as a browser does. A checked box with no
            ' value posts "on".
            If (type = "checkbox" OrElse type = "radio") AndAlso Not Regex.IsMatch(m.Value, "\bchecked\b", RegexOptions.IgnoreCase) Then Continue For
            form(name) = If(Attr(m.Value, "value"), If(type = "checkbox", "on", ""))
        Next
        For Each m As Match In Regex.Matches(html, "<select\b([^>]*)>(.*?)</select>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            Dim name As String = Attr(m.Groups(1).Value, "name")
            If name Is Nothing Then Continue For
            ' The value of the option marked selected wins. Otherwise it is the value of the first
            ' option carrying a value attribute, and a select with no such option is left out.
            Dim opts As MatchCollection = Regex.Matches(m.Groups(2).Value, "<option\b([^>]*)>", RegexOptions.IgnoreCase)
            Dim chosen As String = Nothing
            For Each o As Match In opts
                If chosen Is Nothing Then chosen = Attr(o.Groups(1).Value, "value")
                If Regex.IsMatch(o.Groups(1).Value, "\bselected\b", RegexOptions.IgnoreCase) Then chosen = Attr(o.Groups(1).Value, "value") : Exit For
            Next
            If chosen IsNot Nothing Then form(name) = chosen
        Next
        For Each m As Match In Regex.Matches(html, "<textarea\b([^>]*)>(.*?)</textarea>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            Dim name As String = Attr(m.Groups(1).Value, "name")
            ' Leading CR/LF is trimmed because HTML drops the newline that follows the opening
            ' tag.
            If name IsNot Nothing Then form(name) = HttpUtility.HtmlDecode(m.Groups(2).Value.TrimStart(ControlChars.Cr, ControlChars.Lf))
        Next
        Return form
    End Function

    Private Shared Function Attr(ByVal tag As String, ByVal name As String) As String
        ' Only double-quoted values are found. Nothing means the attribute is absent, which
        ' callers keep apart from an empty value.
        Dim m As Match = Regex.Match(tag, "\b" & name & "\s*=\s*""([^""]*)""", RegexOptions.IgnoreCase)
        If m.Success Then Return HttpUtility.HtmlDecode(m.Groups(1).Value)
        Return Nothing
    End Function
End Class
