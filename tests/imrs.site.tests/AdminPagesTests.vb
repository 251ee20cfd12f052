Imports System.Text.RegularExpressions
Imports System.Web
Imports Xunit

' The pages share one served site, and registering a web user restarts it: run one test at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Sign-in, registration and service pages of the IMRS admin site and its master and error
''' pages, driven over HTTP as served (IMRS_URL), with postbacks as a browser makes them.
''' </summary>
Public Class AdminPagesTests
    ''' <summary>
    ''' Six hex characters from a new Guid for each test instance keep the names a test creates
    ''' apart from those that earlier tests and runs left on the shared site.
    ''' </summary>
    Private ReadOnly Tag As String = Guid.NewGuid.ToString("N").Substring(0, 6)

    <Fact> Public Sub LoginSignsInAndReturnsToReturnUrl()
        Dim s As New WebSession(Site)
        ' The message parameter decodes to '<b>please' and must come back HTML-encoded as
        ' '&lt;b&gt;please', not as markup.
        s.Get("login.aspx?message=%3Cb%3Eplease&ReturnUrl=service_manager.aspx")
        Assert.Contains("&lt;b&gt;please", s.Html)
        ' A wrong password leaves the session on login.aspx with the failure text, while the right
        ' one follows ReturnUrl to service_manager.aspx.
        SignIn(s, "system", "wrong")
        Assert.Contains("login.aspx", s.Url)
        Assert.Contains("not successful", s.Html)
        SignIn(s, "system", "<SYSTEM_PASSWORD>")
        Assert.EndsWith("/service_manager.aspx", s.Url)
    End Sub

    ' A web user goes to web.config and can sign in; a mobile user gets the 10-day note
    <Fact> Public Sub RegisterAddsWebAndMobileUsers()
        Dim s As WebSession = Admin()
        ' An empty kind registers a web user, which redirects to new_profile.aspx with profile=web
        ' and the new name as key.
        Register(s, "", "w" & Tag & "@example.com", "abcdef1")
        Assert.EndsWith("new_profile.aspx?profile=web&key=w" & Tag & "@example.com", s.Url)
        ' A second session shows that the new web user can sign in straight away.
        Dim u As New WebSession(Site)
        u.Get("login.aspx?ReturnUrl=Service_keyword.aspx")
        SignIn(u, "w" & Tag & "@example.com", "abcdef1")
        Assert.EndsWith("/Service_keyword.aspx", u.Url)
        ' ?new_profile=mobile registers a mobile user instead, whose profile page carries the
        ' 10-day note.
        Register(s, "?new_profile=mobile", "m" & Tag, "x")
        Assert.EndsWith("new_profile.aspx?profile=mobile&key=m" & Tag, s.Url)
        Assert.Contains("profile valid for 10 days", s.Html)
    End Sub

    ' Each type is added, and reloaded by ?service_rule=
    <Fact> Public Sub ServiceAddsEachTypeAndReloadsIt()
        Dim s As WebSession = Admin()
        ' Each kind maps to one field name and value that only that type's form has, and the value
        ' is checked again after the reload.
        Dim extra As New Dictionary(Of String, String()) From {
            {"general", {"TextBox_Return_Message", "reply" & Tag}}, {"proposal", {"TextBox_Item_name", "item" & Tag}},
            {"request", {"TextBox_Service_User", "user" & Tag}}, {"forward", {"TextBox_Keyword_mobile_number", "fk" & Tag}}}
        For Each kind As String In extra.Keys
            Dim rule As String = AddService(s, kind, kind & Tag, extra(kind)(0), extra(kind)(1))
            ' Reloading by rule must refill the name and the extra field, and the button must
            ' switch to Update Service.
            s.Get("service.aspx?service_rule=" & rule)
            Assert.Contains("value=""" & kind & Tag & """", s.Html)
            Assert.Contains(extra(kind)(1), s.Html)
            Assert.Contains("value=""Update Service""", s.Html)
        Next
    End Sub

    ' Broadcast/Forward targets, the group list among them; another group rule shows its own groups
    <Fact> Public Sub ServiceSavesForwardTargets()
        Dim s As WebSession = Admin()
        ' A public group named grp plus Tag is added first so that it shows in the group list of
        ' forward rules.
        s.Get("group.aspx?new_group=public")
        s.PostBack(F(s.FieldName("TextBoxGroupName"), "grp" & Tag, s.FieldName("ButtonUpdate"), "Add Group"))
        ' The other rule is saved with the Group target and no group checked, for the comparison
        ' further down.
        Dim other As String = AddService(s, "forward", "fo" & Tag)
        ' Posting back with the list's control name plus '$1' as event target selects its second
        ' item, Group. Further down, '$3' selects the fourth item, Mobile Number.
        s.PostBack(F(s.FieldName("RadioButtonListForward_Type"), "Group"), s.FieldName("RadioButtonListForward_Type") & "$1")
        s.PostBack(F(s.FieldName("ButtonUpdate"), "Update Service"))
        Dim rule As String = AddService(s, "forward", "fw" & Tag)
        s.PostBack(F(s.FieldName("RadioButtonListForward_Type"), "Group"), s.FieldName("RadioButtonListForward_Type") & "$1")
        ' Finds the checkbox for the new group: capture 1 is its form name and capture 2 its
        ' value, which ends in ';grp' plus Tag.
        Dim box As Match = Regex.Match(s.Html, "name=""([^""]*ChklstGroups\$\d+)"" value=""([^""]*;grp" & Tag & ")""")
        s.PostBack(F(box.Groups(1).Value, box.Groups(2).Value, s.FieldName("ButtonUpdate"), "Update Service"))
        s.Get("service.aspx?service_rule=" & rule)
        Assert.Contains("checked=""checked"" value=""" & box.Groups(2).Value & """", s.Html)
        ' Switching the rule dropdown by postback loads the other rule, whose groups must not
        ' include the one checked here.
        s.PostBack(F(s.FieldName("DropDownList_Service_Rule"), Number(other).ToString), s.FieldName("DropDownList_Service_Rule"))
        Assert.Contains("value=""fo" & Tag & """", s.Html)
        Assert.DoesNotContain("checked=""checked"" value=""" & box.Groups(2).Value & """", s.Html)
        s.Get("service.aspx?service_rule=" & rule)
        s.PostBack(F(s.FieldName("RadioButtonListForward_Type"), "Mobile Number"), s.FieldName("RadioButtonListForward_Type") & "$3")
        ' With the Mobile Number target, the typed number is stored and shown again on reload.
        s.PostBack(F(s.FieldName("TextBox_mobile_number_mv_mobile"), "0300" & Tag, s.FieldName("ButtonUpdate"), "Update Service"))
        s.Get("service.aspx?service_rule=" & rule)
        Assert.Contains("value=""0300" & Tag & """", s.Html)
    End Sub

    ' an update that fails on a rate that is not a number leaves the stored service as it was
    <Fact> Public Sub ServiceKeepsTheStoredRuleWhenAnUpdateFails()
        Dim s As WebSession = Admin()
        Dim rule As String = AddService(s, "proposal", "ok" & Tag)
        ' 'ten' is not a number, so the update fails and the stored name stays 'ok' plus Tag
        ' instead of 'bad' plus Tag.
        s.PostBack(F(s.FieldName("TextBox_Service_Name"), "bad" & Tag, s.FieldName("TextBox_Current_rate"), "ten", s.FieldName("ButtonUpdate"), "Update Service"))
        s.Get("service.aspx?service_rule=" & rule)
        Assert.Contains("value=""ok" & Tag & """", s.Html)
    End Sub

    ' rule numbers count on per type: the largest of that type plus one
    <Fact> Public Sub ServiceNumbersRulesPerType()
        Dim s As WebSession = Admin()
        ' Adding a proposal between the two general rules must not move the general count, because
        ' each type counts on from its own largest number.
        Dim general As Integer = Number(AddService(s, "general", "a" & Tag))
        Dim proposals As Integer = Number(AddService(s, "proposal", "b" & Tag))
        Assert.Equal(general + 1, Number(AddService(s, "general", "c" & Tag)))
        Assert.Equal(proposals + 1, Number(AddService(s, "proposal", "d" & Tag)))
    End Sub

    ' Filter, page, edit and remove
    <Fact> Public Sub ServiceManagerFiltersPagesEditsAndRemoves()
        Dim s As WebSession = Admin()
        Dim rule As String = AddService(s, "request", "r" & Tag)
        ' Eleven extra general rules give the grid enough rows for the page links that Row and the
        ' page-2 click follow.
        For i As Integer = 1 To 11
            AddService(s, "general", "p" & i & Tag)
        Next
        s.Get("service_manager.aspx")
        s.PostBack(F(s.FieldName("DropDownListServiceType"), "Request"), s.FieldName("DropDownListServiceType"))
        ' Each grid row shows 'Type;N' and then the type, so with the Request filter every matched
        ' type cell must read Request.
        Dim types As MatchCollection = Regex.Matches(s.Html, "<td>[^<;]*;\d+</td><td>([^<]*)</td>")
        Assert.NotEmpty(types)
        Assert.All(types.Cast(Of Match), Sub(m) Assert.Equal("Request", m.Groups(1).Value))
        ' The edit link inside the rule's own row leads to service.aspx for that rule. The URL is
        ' decoded before the comparison because the ';' in the rule can arrive URL-encoded.
        s.PostBack(Nothing, Target(Row(s, rule), "edit"))
        Assert.EndsWith("service.aspx?service_rule=" & rule, HttpUtility.UrlDecode(s.Url))
        s.Get("service_manager.aspx")
        ' Page 2 of the unfiltered grid is expected to hold general rules.
        s.PostBack(Nothing, Target(s.Html, "2"))
        Assert.Matches("<td>General;\d+</td>", s.Html)
        s.PostBack(F(s.FieldName("DropDownListServiceType"), "Request"), s.FieldName("DropDownListServiceType"))
        ' The Request filter is applied again after the fresh Get, and then the rule's remove link
        ' deletes it from the grid and from service.aspx.
        s.PostBack(Nothing, Target(Row(s, rule), "remove"))
        Assert.DoesNotContain("<td>" & rule & "</td>", s.Html)
        s.Get("service.aspx?service_rule=" & rule)
        Assert.DoesNotContain("r" & Tag, s.Html)
    End Sub

    ' removing a service drops its detail row: a new service that takes its number gets its own
    <Fact> Public Sub ServiceManagerRemovesTheDetailRow()
        Dim s As WebSession = Admin()
        Dim rule As String = AddService(s, "general", "old" & Tag, "TextBox_Return_Message", "old reply " & Tag)
        s.Get("service_manager.aspx")
        s.PostBack(F(s.FieldName("DropDownListServiceType"), "General"), s.FieldName("DropDownListServiceType"))
        ' The rule just added is the largest general one, so after its removal the next add takes
        ' the same number. Its reload must show the new reply, not one from an old detail row.
        s.PostBack(Nothing, Target(Row(s, rule), "remove"))
        Assert.Equal(rule, AddService(s, "general", "new" & Tag, "TextBox_Return_Message", "new reply " & Tag))
        s.Get("service.aspx?service_rule=" & rule)
        Assert.Contains("new reply " & Tag, s.Html)
    End Sub

    ' Keywords of every service but Broadcast/Forward, paged
    <Fact> Public Sub ServiceKeywordListsKeywordsWithoutForwards()
        Dim s As WebSession = Admin()
        AddService(s, "forward", "x" & Tag, "TextBox_Keyword_mobile_number", "xk" & Tag)
        ' Each general rule gets its own keyword, and the forward rule's keyword must not appear
        ' on any page.
        For i As Integer = 1 To 11
            AddService(s, "general", "k" & i & Tag, "TextBox_KeywordV1", "kw" & i & Tag)
        Next
        Dim seen As String = ""
        Dim page As New WebSession(Site)
        page.Get("Service_keyword.aspx")
        ' i is the number of the next page link. The loop ends at the first page that has no such
        ' link, after adding every page's HTML to seen.
        For i As Integer = 2 To 1000
            seen &= page.Html
            Dim nextPage As String = Target(page.Html, CStr(i))
            If nextPage = "" Then Exit For
            page.PostBack(Nothing, nextPage)
        Next
        For i As Integer = 1 To 11
            Assert.Contains("<td>kw" & i & Tag & "</td>", seen)
        Next
        Assert.DoesNotContain("xk" & Tag, seen)
    End Sub

    ' service pages and registration send signed-out users and non-admins to login.aspx
    <Fact> Public Sub AdminPagesSendOthersToLogin()
        Dim other As New WebSession(Site)
        other.Get("login.aspx?ReturnUrl=Service_keyword.aspx")
        ' The default user can sign in and reach Service_keyword.aspx, yet that user and a
        ' signed-out session are both sent from each admin page to login with the admin message.
        SignIn(other, "default", "<DEFAULT_SERVICE_PASSWORD>")
        Assert.EndsWith("/Service_keyword.aspx", other.Url)
        For Each page As String In {"service.aspx", "service_manager.aspx", "register.aspx"}
            For Each who As WebSession In {New WebSession(Site), other}
                who.Get(page)
                Assert.EndsWith("login.aspx?message=Please login as web administrator&ReturnUrl=" & page, HttpUtility.UrlDecode(who.Url))
                Assert.Contains(">Please login as web administrator</span>", who.Html)
            Next
        Next
    End Sub

    ' an existing name is refused, for web and mobile users alike; validators apply
    <Fact> Public Sub RegisterRefusesExistingNamesAndInvalidInput()
        Dim s As WebSession = Admin()
        ' Each kind registers the same name twice, and the second attempt stays on register.aspx
        ' with the existing-user text.
        For Each kind As String In {"", "?new_profile=mobile"}
            Register(s, kind, "d" & Tag & "@example.com", "abcdef1")
            Register(s, kind, "d" & Tag & "@example.com", "abcdef1")
            Assert.Contains("register.aspx", s.Url)
            Assert.Contains("user 'd" & Tag & "@example.com' is already exites", s.Html)
        Next
        ' A malformed mail address and a password that starts with a digit fail the validators.
        Register(s, "", "not-a-mail", "1abc")
        Assert.Contains("register.aspx", s.Url)
        Assert.Contains("password start with letter", s.Html)
    End Sub

    ' The master's date and links; an unhandled error shows genericerror.aspx
    <Fact> Public Sub MasterLinksPagesAndErrorsShowGenericError()
        Dim s As New WebSession(Site)
        s.Get("Service_keyword.aspx")
        ' The master prints today's long date followed by ', '. The expected date comes from the
        ' test machine's clock, so the site and the tests must agree on the date.
        Assert.Contains(">" & Now.ToLongDateString & ", ", s.Html)
        For Each page As String In {"login", "register", "new_profile", "service", "service_manager", "Service_keyword", "group", "group_manager",
                                    "mobile_profile", "profile_manager", "forward_manager", "proposal", "messenger", "genericerror"}
            Assert.Contains("href=""" & page & ".aspx", s.Html)
        Next
        ' A corrupted view state raises an unhandled error, which must end on genericerror.aspx.
        s.PostBack(F("__VIEWSTATE", "broken"))
        Assert.Contains("genericerror.aspx", s.Url)
        Assert.Contains("Sorry, an error occurred", s.Html)
    End Sub

#Region "helpers"
    ''' <summary>Adds a service through service.aspx?new_service= and returns its rule "Type;N".</summary>
    Private Shared Function AddService(ByVal s As WebSession, ByVal kind As String, ByVal name As String, ByVal ParamArray more() As String) As String
        ' Opens the new-service form for kind and posts the name with Add Service, together with
        ' each field name and value pair from more.
        s.Get("service.aspx?new_service=" & kind)
        Dim form As Dictionary(Of String, String) = F(s.FieldName("TextBox_Service_Name"), name, s.FieldName("ButtonUpdate"), "Add Service")
        For i As Integer = 0 To more.Length - 1 Step 2
            form(s.FieldName(more(i))) = more(i + 1)
        Next
        s.PostBack(form)
        ' After the add, the page shows the new rule selected: the type option whose value equals
        ' its text (the \1 backreference) and the first selected numeric option. Together they
        ' give, for example, 'General;3'.
        Dim type As String = Regex.Match(s.Html, "selected=""selected"" value=""([^""]*)"">\1</option>").Groups(1).Value
        Return type & ";" & Regex.Match(s.Html, "selected=""selected"" value=""(\d+)""").Groups(1).Value
    End Function

    ''' <summary>The grid row of rule, paging on until it shows.</summary>
    Private Shared Function Row(ByVal s As WebSession, ByVal rule As String) As String
        Do
            ' The match runs from the rule's cell to the end of its row, and Singleline lets '.'
            ' cross line breaks.
            Dim m As Match = Regex.Match(s.Html, "<td>" & Regex.Escape(rule) & "</td>.*?</tr>", RegexOptions.Singleline)
            If m.Success Then Return m.Value
            ' The current page number sits in a plain span in the pager, and the link to that
            ' number plus one leads on, for example from page 2 to the link '3'.
            Dim nextPage As String = Target(s.Html, CStr(CInt(Regex.Match(s.Html, "<span>(\d+)</span>").Groups(1).Value) + 1))
            If nextPage = "" Then Return ""
            s.PostBack(Nothing, nextPage)
        Loop
    End Function

    Private Shared Function Number(ByVal rule As String) As Integer
        ' 'Proposal;7' gives 7.
        Return CInt(rule.Split(";"c)(1))
    End Function

    ''' <summary>__doPostBack target of the link with the given text in html ("" if none).</summary>
    Private Shared Function Target(ByVal html As String, ByVal text As String) As String
        ' Links render as __doPostBack('target','') with the quotes encoded as &#39;. Capture 1 is
        ' the target, and it is empty when no link has exactly that text.
        Return Regex.Match(html, "__doPostBack\(&#39;([^&]+)&#39;,&#39;&#39;\)"">" & Regex.Escape(text) & "</a>").Groups(1).Value
    End Function
#End Region
End Class
