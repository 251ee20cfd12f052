Imports System.IO
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Channels.Tcp
Imports System.Text.RegularExpressions
Imports service.netshell
Imports Xunit

''' <summary>
''' The NetShell manager site as served (NETSHELL_URL) against the running gateway stand-in, driven
''' like a browser. The tests of this class share the gateway's accounts and rules, so they run one
''' after another.
''' </summary>
Public Class NetshellSiteTests
    Private Shared ReadOnly Base As String = If(Environment.GetEnvironmentVariable("NETSHELL_URL"), "http://127.0.0.1:8081/")
    Private Const ADMIN As String = "system@netshell", ADMIN_PASSWORD As String = "YOUR_NETSHELL_PASSWORD"
    Private Const TESTER As String = "operator@netshell", TESTER_PASSWORD As String = "operator"
    ' the masks and numbers of this run start with it, apart from those of other runs and tests
    Private Shared ReadOnly Tag As String = "09" & (DateTime.Now.Ticks \ 10000000 Mod 100000).ToString("00000")
    ''' <summary>
    ''' Holds the remoting proxy that Gateway creates on first use and every later call reuses, so
    ''' the TCP client channel is registered only once per test run.
    ''' </summary>
    Private Shared _gateway As ServiceNeXT

    ' ---- helpers -----------------------------------------------------------------------------

    ''' <summary>The gateway stand-in as EasySMS reaches it (run.sh puts it three ports above the site).</summary>
    Private Shared Function Gateway() As ServiceNeXT
        ' A second RegisterChannel of the same TcpClientChannel throws, so the channel
        ' registration and the proxy creation both sit behind this Nothing check.
        If _gateway Is Nothing Then
            ChannelServices.RegisterChannel(New TcpClientChannel(), False)
            _gateway = CType(Activator.GetObject(GetType(ServiceNeXT), "tcp://127.0.0.1:" & (New Uri(Base).Port + 3) & "/netshell.rem"), ServiceNeXT)
        End If
        Return _gateway
    End Function

    ''' <summary>Signs in on login.aspx (with its query) and returns the session where the site sent it.</summary>
    Private Shared Function SignIn(ByVal user As String, ByVal password As String, Optional ByVal login As String = "login.aspx") As WebSession
        Dim s As New WebSession(Base)
        ' The login page is fetched first so that FieldName and the postback have a form to read
        ' from; the optional query (such as a ReturnUrl) is carried on this first request.
        s.Get(login)
        s.PostBack(New Dictionary(Of String, String) From {{s.FieldName("UserName"), user}, {s.FieldName("Password"), password}, {s.FieldName("LoginButton"), "sign in"}})
        ' The session is returned wherever the postback ended, so a wrong password leaves it on
        ' the login page, as the first test relies on.
        Return s
    End Function

    ''' <summary>Saves a rule on credit_rule.aspx or blocked_rule.aspx (key "new" or an id); returns the id it was saved under.</summary>
    Private Shared Function SaveRule(ByVal s As WebSession, ByVal page As String, ByVal key As String, ByVal mask As String, ByVal active As Boolean, Optional ByVal credit As String = "1") As String
        ' With key "new" the page starts a blank rule; with an id it loads that rule for editing,
        ' so the same helper both adds and updates.
        s.Get(page & "?key=" & key)
        Dim f As New Dictionary(Of String, String) From {{s.FieldName("TextBoxMsak"), mask}, {s.FieldName("TextBoxNotes"), "note " & mask},
            {s.FieldName("RadioButtonListIsActive"), If(active, "true", "false")}, {s.FieldName("Button_Register"), "save"}}
        ' Only the credit rule page has a credit box, so the credit field is added to the post
        ' just for that page.
        If page = "credit_rule.aspx" Then f(s.FieldName("TextBoxCredit")) = credit
        s.PostBack(f)
        ' Every save must show the confirmation text, otherwise the calling test fails here.
        Assert.Contains("configuration saved", s.Html)
        ' The saved rule's id is read back from the selected option of the page's list after the
        ' save. If no option is selected, the id comes back as an empty string.
        Return Regex.Match(s.Html, "<option selected=""selected"" value=""([^""]*)""").Groups(1).Value
    End Function

    ''' <summary>Walks a rule grid's pages from the current one until the rule's row shows; its html, or Nothing.</summary>
    Private Shared Function FindRow(ByVal s As WebSession, ByVal id As String) As String
        Do
            ' The row is matched by its first cell being exactly the id, so id 1 does not match a
            ' row for id 12.
            Dim row As Match = Regex.Match(s.Html, "<tr>\s*<td>" & id & "</td>.*?</tr>", RegexOptions.Singleline)
            If row.Success Then Return row.Value
            ' The grid's current page number is the pager's number shown inside a span rather than
            ' a link.
            Dim current As Integer = CInt(Regex.Match(s.Html, "<span>(\d+)</span>").Groups(1).Value)
            ' The next page is the pager link whose text is one more than the current page, so on
            ' page 2 it looks for the link reading 3. Its __doPostBack target is captured from the
            ' HTML-encoded quotes.
            Dim nextPage As Match = Regex.Match(s.Html, "__doPostBack\(&#39;([^&]*DataGridService[^&]*)&#39;,&#39;&#39;\)"">" & (current + 1) & "</a>")
            ' On the last page no such link exists, so the walk ends with Nothing and the grid is
            ' left on that page.
            If Not nextPage.Success Then Return Nothing
            s.PostBack(Nothing, nextPage.Groups(1).Value)
        Loop
    End Function

    ''' <summary>Clicks the "edit" or "remove" link of the rule's row.</summary>
    Private Shared Sub Command(ByVal s As WebSession, ByVal id As String, ByVal name As String)
        Dim row As String = FindRow(s, id)
        Assert.NotNull(row)
        ' The row's link target ends in LinkButton followed by the name, so name must be "Edit" or
        ' "Remove". Posting back with that target is a click on the link.
        s.PostBack(Nothing, Regex.Match(row, "&#39;([^&]*LinkButton" & name & ")&#39;").Groups(1).Value)
    End Sub

    Private Shared Sub Filter(ByVal s As WebSession, ByVal choice As String)
        ' The dropdown's new value is posted with the dropdown itself as event target, the way an
        ' auto-postback change would arrive.
        s.PostBack(New Dictionary(Of String, String) From {{s.FieldName("DropDownList_Profile_Status"), choice}}, s.FieldName("DropDownList_Profile_Status"))
    End Sub

    Private Shared Function Heading(ByVal s As WebSession) As String
        ' Yields an empty string when the heading label is missing, which makes the callers'
        ' Assert.Equal fail with that empty value.
        Return Regex.Match(s.Html, "id=""ctl00_LabelHeading""[^>]*>([^<]*)<").Groups(1).Value
    End Function

    ' ---- one test a job ----------------------------------------------------------------------

    <Fact>
    Public Sub SignIn_ReturnsToReturnUrl_WrongPasswordStays()
        ' A wrong password must leave the visitor on the login page with the error message and not
        ' follow the ReturnUrl.
        Dim s As WebSession = SignIn(ADMIN, "wrong", "login.aspx?ReturnUrl=report.aspx")
        Assert.Contains("login.aspx", s.Url)
        Assert.Contains("Wrong account or password.", s.Html)
        s = SignIn(ADMIN, ADMIN_PASSWORD, "login.aspx?ReturnUrl=report.aspx")
        Assert.EndsWith("/report.aspx", s.Url)
    End Sub

    <Fact>
    Public Sub Home_ShowsAccountInformation()
        Dim s As WebSession = SignIn(TESTER, TESTER_PASSWORD)
        Assert.EndsWith("/default.aspx", s.Url)
        ' The balance is matched as any run of digits because other tests charge the same account.
        Assert.Matches("<marquee[^>]*>account operator@netshell, mobile # 03001110004, balance \d+ credit.</marquee>", s.Html)
    End Sub

    <Fact>
    Public Sub Reports_ShowOneReportAParagraph()
        Dim s As WebSession = SignIn(TESTER, TESTER_PASSWORD)
        For Each mobile As String In {Tag & "3001", Tag & "3002"}
            ' Each send goes straight to the gateway, not through the site, so the report page
            ' must pick up messages sent by another client.
            Assert.StartsWith("message sent", Gateway().send("", mobile, "0041", TESTER, TESTER_PASSWORD, "True"))
        Next
        s.Get("report.aspx")
        Dim text As String = Regex.Match(s.Html, "<textarea[^>]*>\s*(.*?)</textarea>", RegexOptions.Singleline).Groups(1).Value
        ' Reports are separated by a blank line with optional carriage returns; exactly two are
        ' expected and in sending order.
        Dim reports As String() = Regex.Split(text, "\r?\n\r?\n")
        Assert.Equal(2, reports.Length)
        Assert.EndsWith("delivered to mobile # " & Tag & "3001.", reports(0))
        Assert.EndsWith("delivered to mobile # " & Tag & "3002.", reports(1))
    End Sub

    <Fact>
    Public Sub CreditRule_AddsWithNewId_AndUpdatesIt()
        Dim s As WebSession = SignIn(ADMIN, ADMIN_PASSWORD)
        Dim id As String = SaveRule(s, "credit_rule.aspx", "new", Tag & "11", True, "2.5")
        ' Saving again under the returned id must update that rule in place, giving back the same
        ' id.
        Assert.Equal(id, SaveRule(s, "credit_rule.aspx", id, Tag & "12", False, "4"))
        s.Get("credit_rule.aspx?key=" & id)
        ' The form is reloaded from the server so the check reads the stored values, not what was
        ' just posted.
        Dim f As Dictionary(Of String, String) = WebSession.FormFields(s.Html)
        Assert.Equal(Tag & "12", f(s.FieldName("TextBoxMsak")))
        Assert.Equal("4", f(s.FieldName("TextBoxCredit")))
        Assert.Equal("false", f(s.FieldName("RadioButtonListIsActive")))
    End Sub

    <Fact>
    Public Sub CreditRuleManager_PagesToARule_EditsIt_AndStartsANewOne()
        Dim s As WebSession = SignIn(ADMIN, ADMIN_PASSWORD)
        ' Ten inactive rules are saved first so the active one is pushed past the first grid page,
        ' which makes Command page forward to find it.
        For i As Integer = 1 To 10 ' the rule lands past the first page
            SaveRule(s, "credit_rule.aspx", "new", Tag & "13", False)
        Next
        Dim id As String = SaveRule(s, "credit_rule.aspx", "new", Tag & "13", True)
        s.Get("credit_rule_manager.aspx")
        Command(s, id, "Edit")
        Assert.EndsWith("/credit_rule.aspx?key=" & id, s.Url)
        Assert.Equal(Tag & "13", WebSession.FormFields(s.Html)(s.FieldName("TextBoxMsak")))
        s.Get("credit_rule_manager.aspx")
        ' LinkButton1 is posted by its full control name; it is the manager's link that opens a
        ' blank rule form.
        s.PostBack(Nothing, "ctl00$ContentPlaceHolder1$LinkButton1")
        Assert.EndsWith("/credit_rule.aspx?key=new", s.Url)
    End Sub

    <Fact>
    Public Sub BlockedRules_AddEditAndManage()
        Dim s As WebSession = SignIn(ADMIN, ADMIN_PASSWORD)
        Dim id As String = SaveRule(s, "blocked_rule.aspx", "new", Tag & "21", True)
        Assert.Equal(id, SaveRule(s, "blocked_rule.aspx", id, Tag & "22", False))
        s.Get("blocked_rule_management.aspx")
        ' The row cells are mask, active flag and notes, the notes being the "note " plus mask
        ' text that SaveRule writes.
        Assert.Contains("<td>" & Tag & "22</td><td>False</td><td>note " & Tag & "22</td>", FindRow(s, id))
        Command(s, id, "Edit")
        Assert.EndsWith("/blocked_rule.aspx?key=" & id, s.Url)
        Assert.Equal(Tag & "22", WebSession.FormFields(s.Html)(s.FieldName("TextBoxMsak")))
        s.Get("blocked_rule_management.aspx")
        s.PostBack(Nothing, "ctl00$ContentPlaceHolder1$LinkButton1")
        Assert.EndsWith("/blocked_rule.aspx?key=new", s.Url)
    End Sub

    <Fact>
    Public Sub Masters_ShowThePageHeading_Menu4OnlyForAnAdministrator()
        Dim s As New WebSession(Base)
        s.Get("login.aspx")
        Assert.Equal("NETSHELL MANAGER | LOGIN", Heading(s))
        s = SignIn(ADMIN, ADMIN_PASSWORD)
        Assert.Equal("NETSHELL MANAGER | HOME", Heading(s))
        Assert.DoesNotMatch("id=""ctl00_Menu4"" class=""aspNetDisabled""", s.Html)
        s.Get("blocked_rule_management.aspx")
        Assert.Equal("NETSHELL MANAGER | BLOCKED RULE MANAGER", Heading(s))
        s = SignIn(TESTER, TESTER_PASSWORD)
        Assert.Matches("id=""ctl00_Menu4"" class=""aspNetDisabled""", s.Html)
        s.Get("report.aspx")
        Assert.Equal("NETSHELL MANAGER | REPORTS", Heading(s))
    End Sub

    <Fact>
    Public Sub EachVisitor_KeepsTheAccountTheySignedInWith()
        Dim adminSession As WebSession = SignIn(ADMIN, ADMIN_PASSWORD)
        ' The two sessions sign in one after the other; each must still see its own account
        ' afterwards, so signing in one visitor does not change the other's account.
        Dim testerSession As WebSession = SignIn(TESTER, TESTER_PASSWORD)
        adminSession.Get("default.aspx")
        Assert.Contains("account system@netshell,", adminSession.Html)
        adminSession.Get("blocked_rule_management.aspx")
        Assert.EndsWith("/blocked_rule_management.aspx", adminSession.Url)
        testerSession.Get("default.aspx")
        Assert.Contains("account operator@netshell,", testerSession.Html)
    End Sub

    <Fact>
    Public Sub RulesSavedHere_GovernWhatTheGatewayDoes()
        Dim s As WebSession = SignIn(ADMIN, ADMIN_PASSWORD)
        SaveRule(s, "blocked_rule.aspx", "new", Tag & "26", True)
        SaveRule(s, "credit_rule.aspx", "new", Tag & "19", True, "3")
        ' The blocked mask is Tag followed by 26 and the mobile is that mask followed by 00, so
        ' the gateway must block a number that starts with the mask. The same holds for the credit
        ' mask and its charge of 3.
        Assert.StartsWith("Error: mobile # " & Tag & "2600 is blocked", Gateway().send("", Tag & "2600", "0041", TESTER, TESTER_PASSWORD, "False"))
        Assert.Contains(", 3 credit charged,", Gateway().send("", Tag & "1900", "0041", TESTER, TESTER_PASSWORD, "False"))
    End Sub

    ' ---- rules -------------------------------------------------------------------------------

    <Fact>
    Public Sub Filters_ListOnlyActiveOrInactiveRules()
        Dim s As WebSession = SignIn(ADMIN, ADMIN_PASSWORD)
        For Each page As String In {"credit_rule", "blocked_rule"}
            Dim active As String = SaveRule(s, page & ".aspx", "new", Tag & "14", True)
            Dim inactive As String = SaveRule(s, page & ".aspx", "new", Tag & "15", False)
            s.Get(If(page = "credit_rule", "credit_rule_manager.aspx", "blocked_rule_management.aspx"))
            Filter(s, "active")
            ' After filtering to active rules, no row may show False in its active cell, and the
            ' new active rule must still be found across the pages.
            Assert.DoesNotMatch("<td>False</td>", s.Html)
            Assert.NotNull(FindRow(s, active))
            Filter(s, "inactive")
            Assert.DoesNotMatch("<td>True</td>", s.Html)
            Assert.NotNull(FindRow(s, inactive))
            Filter(s, "all")
            Assert.NotNull(FindRow(s, active))
        Next
    End Sub

    <Fact>
    Public Sub NewId_IsTheFirstFreeIdFromTheListCount()
        Dim s As WebSession = SignIn(ADMIN, ADMIN_PASSWORD)
        ' a removed rule below the highest id makes the list count an id in use
        Dim first As String = SaveRule(s, "credit_rule.aspx", "new", Tag & "16", True)
        SaveRule(s, "credit_rule.aspx", "new", Tag & "16", True)
        ' One rule is removed in the gateway's own configuration and written back, so the site
        ' sees a gap below its highest id.
        Dim ds As netshell_ds = Gateway().get_config(ADMIN, ADMIN_PASSWORD)
        ds.tblCreditRule.FindByid(first).Delete()
        Gateway().set_config(ADMIN, ADMIN_PASSWORD, ds.GetXml())
        s.Get("credit_rule.aspx?key=new")
        Dim ids As New List(Of String)
        For Each m As Match In Regex.Matches(s.Html, "<option[^>]*value=""([^""]*)""")
            ids.Add(m.Groups(1).Value)
        Next
        ' The expected id starts at the number of listed options and moves up past ids in use. For
        ' example, with ids 0 to 5 and 3 removed, five options are listed, 5 is taken, so the new
        ' rule gets 6.
        Dim expected As Integer = ids.Count
        Do While ids.Contains(expected.ToString())
            expected += 1
        Loop
        Assert.Equal(expected.ToString(), SaveRule(s, "credit_rule.aspx", "new", Tag & "17", True))
    End Sub

    <Fact>
    Public Sub Remove_TakesTheRuleOutOfTheGateway()
        Dim s As WebSession = SignIn(ADMIN, ADMIN_PASSWORD)
        Dim credit As String = SaveRule(s, "credit_rule.aspx", "new", Tag & "18", False)
        Dim blocked As String = SaveRule(s, "blocked_rule.aspx", "new", Tag & "25", True)
        s.Get("credit_rule_manager.aspx")
        ' The credit rule was saved inactive, so the grid is filtered to inactive rules before
        ' looking for its row.
        Filter(s, "inactive")
        Command(s, credit, "Remove")
        Assert.Null(FindRow(s, credit))
        s.Get("blocked_rule_management.aspx")
        Command(s, blocked, "Remove")
        ' The removals are checked in the gateway's configuration, not only in the grids.
        Dim ds As netshell_ds = Gateway().get_config(ADMIN, ADMIN_PASSWORD)
        Assert.Null(ds.tblCreditRule.FindByid(credit))
        Assert.Null(ds.tblBlockedRule.FindByid(blocked))
    End Sub

    <Fact>
    Public Sub NonAdministrator_IsSignedOutAndSentToLogin()
        For Each page As String In {"credit_rule.aspx", "credit_rule_manager.aspx", "blocked_rule.aspx", "blocked_rule_management.aspx"}
            ' A fresh sign-in is made for each page because the redirect signs the operator out,
            ' removing the auth cookie.
            Dim s As WebSession = SignIn(TESTER, TESTER_PASSWORD)
            s.Get(page)
            Assert.Contains("/login.aspx?message=Please", s.Url)
            Assert.EndsWith("&ReturnUrl=" & page, s.Url)
            Assert.Null(s.Cookies.GetCookies(New Uri(Base))(".NETSHELLAUTH"))
            ' the administrator signing in there comes back to the page
            s.PostBack(New Dictionary(Of String, String) From {{s.FieldName("UserName"), ADMIN}, {s.FieldName("Password"), ADMIN_PASSWORD}, {s.FieldName("LoginButton"), "sign in"}})
            Assert.EndsWith("/" & page, s.Url)
        Next
    End Sub

    <Fact>
    Public Sub ErrorPage_ShowsDescriptionAndUrl_Encoded()
        Dim s As WebSession = SignIn(ADMIN, ADMIN_PASSWORD)
        ' A key that names no rule must land on the error page with the null reference message and
        ' the failing address.
        s.Get("credit_rule.aspx?key=no-such-rule")
        Assert.Contains("/error.aspx?description=", s.Url)
        Assert.Contains("Object reference not set to an instance of an object", s.Html)
        Assert.Contains("credit_rule.aspx?key=no-such-rule", s.Html)
        ' Markup in the description must come back HTML-encoded, not as tags.
        s.Get("error.aspx?description=" & Uri.EscapeDataString("<b>bad</b>") & "&url=x")
        Assert.Contains("&lt;b&gt;bad&lt;/b&gt;", s.Html)
    End Sub
End Class
