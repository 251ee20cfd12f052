Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Web
Imports Xunit

''' <summary>
''' The group, profile, forward, proposal and messenger pages of the IMRS admin site, driven over
''' HTTP as served (IMRS_URL), with their data made through the site's own pages.
''' </summary>
Public Class ProfilePagesTests
    ''' <summary>
    ''' Six hex characters of a new GUID; xUnit builds a new instance for each test, so each test's
    ''' services, groups and users get names no earlier run has used, and every regex below finds
    ''' its rows by that suffix.
    ''' </summary>
    Private ReadOnly Tag As String = Guid.NewGuid.ToString("N").Substring(0, 6)

    ' New public group with a subscribed service, then reloaded by ?group_rule=
    <Fact> Public Sub GroupAddsPublicGroupAndReloadsIt()
        Dim s As WebSession = Admin()
        ' The service requires login ("true"), because
        ' GroupNumbersPerTypeAndOffersLoginServicesOnly shows that group.aspx does not offer
        ' login-free services as checkboxes.
        AddService(s, "general", "g" & Tag, "true")
        s.Get("group.aspx?new_group=public")
        ' On group.aspx the service checkbox values have the form "General;N;name", so matching on
        ' the tagged name gives the exact value to tick now and to find checked later.
        Dim svc As String = Regex.Match(s.Html, "value=""(General;\d+;g" & Tag & ")""").Groups(1).Value
        ' Tick gives the posted name of the checkbox whose value is svc, and posting svc under
        ' that name is what a browser sends for a ticked box.
        s.PostBack(F(s.FieldName("TextBoxGroupName"), "grp" & Tag, Tick(s, svc), svc, s.FieldName("ButtonUpdate"), "Add Group"))
        ' After Add Group the page keeps the new group selected, so its number is read from the id
        ' list.
        Dim id As String = Selected(s, "DropDownListGroupId")
        ' group_rule takes "Type;N", for example "Public;7", which reopens the saved group.
        s.Get("group.aspx?group_rule=Public;" & id)
        Assert.Contains("value=""grp" & Tag & """", s.Html)
        Assert.Contains("checked=""checked"" value=""" & svc & """", s.Html)
        ' The button reads "Add Group" on a new group and "Update Group" once the group exists,
        ' which shows the page loaded it for editing.
        Assert.Equal("Update Group", Regex.Match(s.Html, "name=""[^""]*ButtonUpdate"" value=""([^""]*)""").Groups(1).Value)
    End Sub

    ' List, filter by type, edit and remove a group
    <Fact> Public Sub GroupManagerFiltersEditsAndRemoves()
        Dim s As WebSession = Admin()
        ' AddGroup returns the "Type;N" id, which is used later to open the group directly.
        Dim pub As String = AddGroup(s, "public", "pub" & Tag)
        Dim per As String = AddGroup(s, "personal", "per" & Tag)
        s.Get("group_manager.aspx")
        ' Pick posts the list back as its change event does, so the grid reloads showing only
        ' Personal groups.
        Pick(s, "DropDownListGroupType", "Personal")
        Assert.NotNull(Seek(s, "per" & Tag))
        ' A fresh Get brings the grid back to page 1 with no filter, because Seek may have left
        ' the session on a later page.
        s.Get("group_manager.aspx")
        Pick(s, "DropDownListGroupType", "Personal")
        Assert.Null(Seek(s, "pub" & Tag))
        s.Get("group_manager.aspx")
        ' Seek leaves the session on the page that holds the row, so the edit link's postback
        ' target is valid there; posting no fields is the same as clicking it.
        s.PostBack(Nothing, Link(Seek(s, "pub" & Tag), "LinkButtonEdit"))
        ' The URL is decoded because the ";" in the query may come back percent-encoded.
        Assert.EndsWith("group.aspx?group_rule=" & pub, HttpUtility.UrlDecode(s.Url))
        s.Get("group_manager.aspx")
        s.PostBack(Nothing, Link(Seek(s, "per" & Tag), "LinkButtonRemove"))
        s.Get("group_manager.aspx")
        Assert.Null(Seek(s, "per" & Tag))
        ' The removed group's id no longer brings back its name.
        s.Get("group.aspx?group_rule=" & per)
        Assert.DoesNotContain("per" & Tag, s.Html)
    End Sub

    ' A mobile user's groups, expiry, counters and disable flag are saved
    <Fact> Public Sub MobileProfileSavesTheProfile()
        Dim s As WebSession = Admin()
        Dim grp As String = AddGroup(s, "public", "mp" & Tag)
        Register(s, "m" & Tag, "mobile")
        ' profile_key is "kind;login name".
        s.Get("mobile_profile.aspx?profile_key=mobile;m" & Tag)
        ' Group checkboxes on mobile_profile.aspx carry "Type;N;name", the group id followed by
        ' its name.
        Dim value As String = grp & ";mp" & Tag
        ' "on" is what a browser posts for a ticked checkbox, and the Update Profile button is
        ' posted with the form as its clicker.
        s.PostBack(F(Tick(s, value), value, s.FieldName("TextBoxMobile"), "555" & Tag, s.FieldName("DropDownListProfileExpire"), "1 month",
                     s.FieldName("DropDownListAllowMessage"), "50", s.FieldName("TextBoxSMSCount"), "3", s.FieldName("CheckBoxIsDisableProfile"), "on",
                     s.FieldName("ButtonUpdate"), "Update Profile"))
        ' Reloading with a Get makes the asserts read what was stored and not the posted form
        ' echoed back.
        s.Get("mobile_profile.aspx?profile_key=mobile;m" & Tag)
        Assert.Equal("m" & Tag, Selected(s, "DropDownListLoginName"))
        Assert.Equal("1 month", Selected(s, "DropDownListProfileExpire"))
        Assert.Equal("50", Selected(s, "DropDownListAllowMessage"))
        Assert.Contains("value=""555" & Tag & """", s.Html)
        Assert.Contains("value=""3""", s.Html)
        Assert.Contains("checked=""checked"" value=""" & value & """", s.Html)
        ' The pattern lets other attributes stand between the checkbox's name and its checked
        ' mark.
        Assert.Matches("CheckBoxIsDisableProfile""[^>]*checked", s.Html)
        ' an empty SMS count is saved as 0
        s.PostBack(F(s.FieldName("TextBoxSMSCount"), "", s.FieldName("ButtonUpdate"), "Update Profile"))
        ' The check reads the page that the postback returns, where the textbox renders its value
        ' before its name.
        Assert.Matches("value=""0"" name=""[^""]*TextBoxSMSCount""", s.Html)
    End Sub

    ' A new web password is mailed to the sink and replaces the old one; web and mobile profiles
    ' are removed, a removed web user signs in no more; "edit" of a mobile profile opens mobile_profile.aspx
    <Fact> Public Sub ProfileManagerMailsPasswordAndRemovesProfiles()
        Dim s As WebSession = Admin()
        Dim web As String = "w" & Tag & "@example.com"
        ' For a "web" profile, SitePages.Register waits for the site restart that the new web user
        ' causes.
        Register(s, web, "web")
        Register(s, "r" & Tag, "mobile")
        s.Get("profile_manager.aspx")
        ' Edit on a web profile row mails a new password and saves it, which restarts the site
        ' again, hence the wait.
        s.PostBack(Nothing, Link(Seek(s, web), "LinkButtonEdit"))
        AwaitRestart()
        ' MailedPassword polls the mail sink's log for the recovery mail sent to this address.
        Dim password As String = MailedPassword(web)
        Assert.True(SignsIn(web, password))
        ' "abc12345" is the password given at registration, so failing with it shows the mailed
        ' one replaced it.
        Assert.False(SignsIn(web, "abc12345"))

        s.Get("profile_manager.aspx")
        s.PostBack(Nothing, Link(Seek(s, web), "LinkButtonRemove"))
        AwaitRestart()
        s.Get("profile_manager.aspx")
        Assert.Null(Seek(s, web))
        ' Once the profile is removed, not even the mailed password signs in.
        Assert.False(SignsIn(web, password))

        s.Get("profile_manager.aspx")
        ' The type filter is set to Mobile before each Seek so that the grid lists the mobile
        ' profile.
        Pick(s, "DropDownList_Profile_type", "Mobile")
        s.PostBack(Nothing, Link(Seek(s, "r" & Tag), "LinkButtonEdit"))
        ' Edit on a mobile row sends the browser to that profile's page instead of mailing a
        ' password.
        Assert.EndsWith("mobile_profile.aspx?profile_key=mobile;r" & Tag, HttpUtility.UrlDecode(s.Url))
        s.Get("profile_manager.aspx")
        Pick(s, "DropDownList_Profile_type", "Mobile")
        s.PostBack(Nothing, Link(Seek(s, "r" & Tag), "LinkButtonRemove"))
        s.Get("profile_manager.aspx")
        Pick(s, "DropDownList_Profile_type", "Mobile")
        Assert.Null(Seek(s, "r" & Tag))
    End Sub

    ' Auto-forward groups, rule and disable flag of a General service
    <Fact> Public Sub ForwardManagerSavesAutoForward()
        Dim s As WebSession = Admin()
        ' The forward page's group checkboxes carry "Type;N;name", so the group name is appended
        ' to AddGroup's id.
        Dim grp As String = AddGroup(s, "public", "fw" & Tag) & ";fw" & Tag
        ' AddService returns the rule "Type;N", the value of the matching option in
        ' DropDownListServiceRule.
        Dim rule As String = AddService(s, "general", "f" & Tag, "true")
        s.Get("forward_manager.aspx")
        Pick(s, "DropDownListServiceRule", rule)
        ' The disable checkbox is given Nothing, and the last assert checks it comes back
        ' unchecked.
        s.PostBack(F(Tick(s, grp), grp, s.FieldName("DropDownListForwardRule"), "Daily", s.FieldName("RadioButtonListTimeBound"), "true",
                     s.FieldName("CheckBoxIsDisableAutoForward"), Nothing, s.FieldName("ButtonUpdate"), "Update"))
        s.Get("forward_manager.aspx")
        Pick(s, "DropDownListServiceRule", rule)
        Assert.Equal("Daily", Selected(s, "DropDownListForwardRule"))
        ' The "true" item of the time-bound radio list is the checked one after the reload.
        Assert.Contains("value=""true"" checked", s.Html)
        Assert.Contains("checked=""checked"" value=""" & grp & """", s.Html)
        Assert.DoesNotMatch("CheckBoxIsDisableAutoForward""[^>]*checked", s.Html)
    End Sub

    ' Proposals recorded by the engine, newest first, with the marquee of the service
    <Fact> Public Sub ProposalListsEngineProposalsNewestFirst()
        Dim s As WebSession = Admin()
        ' The proposal service is login-free ("false"), so the anonymous messenger session below
        ' can post rates for item "I" plus the tag.
        AddService(s, "proposal", "p" & Tag, "false", "I" & Tag)
        Dim m As New WebSession(Site)
        ' Two rates, 12 and then 15, are recorded by the engine in that order.
        Send(m, "p" & Tag & " 12")
        Send(m, "p" & Tag & " 15")
        s.Get("proposal.aspx")
        ' The marquee carries the latest rate of the item, 15, not the earlier 12.
        Assert.Contains("[Category-buy I" & Tag & " 15 ]", Regex.Match(s.Html, "<marquee.*?</marquee>").Value)
        ' Collects, in page order, the rate cell that follows each cell of this item and joins
        ' them with "|"; newest first, the two rows read "15|12".
        Dim rows As String = String.Join("|", Regex.Matches(s.Html, "I" & Tag & "</td><td>(\d+)").Cast(Of Match).Select(Function(x) x.Groups(1).Value))
        Assert.StartsWith("15|12", rows)
    End Sub

    ' The typed text goes to the engine and each reply is shown
    <Fact> Public Sub MessengerShowsSentTextAndReply()
        Dim s As WebSession = Admin()
        AddService(s, "general", "h" & Tag, "false")
        ' Send returns the decoded mailbox text of a fresh, signed-out messenger session.
        Dim box As String = Send(New WebSession(Site), "h" & Tag & " please")
        Assert.Contains(" send: h" & Tag & " please", box)
        ' [^\n]* allows any label between "receive:" and ": reply" on the same line.
        Assert.Matches("receive:[^\n]*: reply h" & Tag, box)
    End Sub

    ' every page here sends a signed-out user and a signed-in non-admin to login.aspx
    <Fact> Public Sub PagesSendNonAdminsToLogin()
        Dim s As WebSession = Admin()
        Dim web As String = "n" & Tag & "@example.com"
        Register(s, web, "web")
        Dim u As New WebSession(Site)
        ' The non-admin signs in with the registration password through the login form.
        u.Get("login.aspx?ReturnUrl=messenger.aspx")
        u.PostBack(F(u.FieldName("UserName"), web, u.FieldName("Password"), "abc12345", u.FieldName("LoginButton"), "Log In"))
        ' Each page is requested twice: by a new signed-out session and by the signed-in non-admin
        ' u.
        For Each page As String In {"group.aspx", "group_manager.aspx", "mobile_profile.aspx", "profile_manager.aspx", "forward_manager.aspx", "proposal.aspx"}
            For Each who As WebSession In {New WebSession(Site), u}
                who.Get(page)
                ' Decoding lets the message text, its spaces and the ReturnUrl be compared
                ' plainly.
                Assert.EndsWith("login.aspx?message=Please login as web administrator&ReturnUrl=" & page, HttpUtility.UrlDecode(who.Url))
            Next
        Next
    End Sub

    ' group ids are numbered per type; login-free services are not offered to groups
    <Fact> Public Sub GroupNumbersPerTypeAndOffersLoginServicesOnly()
        Dim s As WebSession = Admin()
        ' A login-free service is added so that the last assert can look for it on group.aspx.
        AddService(s, "general", "o" & Tag, "false")
        Dim first As String = AddGroup(s, "personal", "a" & Tag)
        Dim second As String = AddGroup(s, "personal", "b" & Tag)
        ' Ids such as "Personal;4" and "Personal;5": the second group's number is one above the
        ' first.
        Assert.Equal(CInt(first.Split(";"c)(1)) + 1, CInt(second.Split(";"c)(1)))
        s.Get("group.aspx?new_group=public")
        ' A checkbox for this service would have a value ending in ";o" plus the tag followed by
        ' the closing quote.
        Assert.DoesNotContain(";o" & Tag & """", s.Html)
    End Sub

    ' the item filter keeps its rows, and a filter chosen on page 2 shows page 1 of its rows
    <Fact> Public Sub ProposalFilterByItemFromSecondPage()
        Dim s As WebSession = Admin()
        AddService(s, "proposal", "q" & Tag, "false", "Q" & Tag)
        AddService(s, "proposal", "k" & Tag, "false", "K" & Tag)
        Dim m As New WebSession(Site)
        ' Ten K rates and one Q rate give the grid more rows than one page, so a next-page link
        ' appears.
        For i As Integer = 1 To 10
            Send(m, "k" & Tag & " " & i)
        Next
        Send(m, "q" & Tag & " 7")
        s.Get("proposal.aspx")
        ' NextPage gives the pager's ">" postback target, so the filter is chosen while the grid
        ' shows page 2.
        s.PostBack(Nothing, NextPage(s.Html))
        ' With its single row, the Q filter would show nothing if page 2 were kept; seeing the row
        ' shows the grid went back to page 1.
        Pick(s, "DropDownListItem", "Q" & Tag)
        Assert.Contains("Q" & Tag & "</td><td>7", s.Html)
        Assert.DoesNotContain("K" & Tag & "</td>", s.Html)
    End Sub

    ' an item stored with padding is found by each filter mix and on the next page
    <Fact> Public Sub ProposalFiltersMatchAPaddedItem()
        Dim s As WebSession = Admin()
        ' The item is stored with a space before and after it.
        AddService(s, "proposal", "z" & Tag, "false", " Z" & Tag & " ")
        Dim m As New WebSession(Site)
        For i As Integer = 1 To 11
            ' Eleven rates, newest first: rates 11 down to 2 fill page 1 and rate 1 is left for
            ' page 2.
            Send(m, "z" & Tag & " " & i)
        Next
        s.Get("proposal.aspx")
        ' The filter value is the trimmed item, and it must still match the padded one.
        Pick(s, "DropDownListItem", "Z" & Tag)
        s.PostBack(Nothing, NextPage(s.Html))
        ' The rendered cell keeps the item's trailing space, so the pattern includes it.
        Assert.Contains("Z" & Tag & " </td><td>1</td>", s.Html)
        ' Adding today's date filter takes the grid back to page 1, which holds 10 of the 11 rows.
        Pick(s, "DropDownListDate", Now.ToLongDateString)
        Assert.Equal(10, Regex.Matches(s.Html, "Z" & Tag & " </td>").Count)
    End Sub

#Region "helpers"
    ''' <summary>Chooses a value of an AutoPostBack list.</summary>
    Private Shared Sub Pick(ByVal s As WebSession, ByVal id As String, ByVal value As String)
        ' Posts only the list's own field with the new value, and names the list as the postback
        ' target, as an AutoPostBack change does.
        s.PostBack(F(s.FieldName(id), value), s.FieldName(id))
    End Sub

    Private Shared Function Selected(ByVal s As WebSession, ByVal id As String) As String
        ' The name is matched as a suffix because ASP.NET prefixes control names with their
        ' containers' ids; Singleline lets .*? run across lines to the list's closing tag.
        Dim list As String = Regex.Match(s.Html, "<select[^>]*name=""[^""]*" & id & """.*?</select>", RegexOptions.Singleline).Value
        ' Returns an empty string when the list is absent or no option is selected; HtmlDecode
        ' turns entities such as &amp; back into text.
        Return HttpUtility.HtmlDecode(Regex.Match(list, "selected=""selected"" value=""([^""]*)""").Groups(1).Value)
    End Function

    ''' <summary>Posted name of the list checkbox whose value is given.</summary>
    Private Shared Function Tick(ByVal s As WebSession, ByVal value As String) As String
        ' [^>]* keeps the match inside one input tag, and the value is escaped so ";" and other
        ' characters match literally; returns "" if no input carries the value.
        Return Regex.Match(s.Html, "<input[^>]*name=""([^""]+)""[^>]*value=""" & Regex.Escape(value) & """").Groups(1).Value
    End Function

    ''' <summary>The grid row holding text, paging on until it is found; Nothing if none.</summary>
    Private Shared Function Seek(ByVal s As WebSession, ByVal text As String) As String
        Do
            ' Each match is one table row; the tempered token stops at the first </tr>, so rows
            ' are never merged.
            For Each row As Match In Regex.Matches(s.Html, "<tr[^>]*>(?:(?!</tr>).)*</tr>", RegexOptions.Singleline)
                ' The text must fill a whole cell between ">" and "<", so "per1" is not found
                ' inside "per12".
                If Regex.IsMatch(row.Value, ">" & Regex.Escape(text) & "<") Then Return row.Value
            Next
            ' With no next-page link left, the text is on no page and Nothing is returned;
            ' otherwise the session moves on and searches the next page.
            Dim nxt As String = NextPage(s.Html)
            If nxt Is Nothing Then Return Nothing
            s.PostBack(Nothing, nxt)
        Loop
    End Function

    Private Shared Function NextPage(ByVal html As String) As String
        ' The pager's next link shows "&gt;" and HTML-encodes the quotes of its script call as
        ' &#39;; the captured target contains no "&".
        Dim m As Match = Regex.Match(html, "__doPostBack\(&#39;([^&]+)&#39;,&#39;&#39;\)"">&gt;</a>")
        Return If(m.Success, m.Groups(1).Value, Nothing)
    End Function

    Private Shared Function Link(ByVal row As String, ByVal id As String) As String
        ' The link id is matched as the end of a postback target inside the row; returns "" if the
        ' row has no such link.
        Return Regex.Match(row, "__doPostBack\(&#39;([^&]*" & id & ")&#39;").Groups(1).Value
    End Function

    ''' <summary>Adds an enabled service through service.aspx and returns its rule "Type;N".</summary>
    Private Shared Function AddService(ByVal s As WebSession, ByVal kind As String, ByVal name As String, ByVal login As String, Optional ByVal item As String = "") As String
        ' kind picks the form: "general" gets keyword V1 and a reply text, other kinds get keyword
        ' V3, the item and a current rate of 10.
        s.Get("service.aspx?new_service=" & kind)
        Dim form As Dictionary(Of String, String) = F(s.FieldName("TextBox_Service_Name"), name, s.FieldName("RadioButtonListLogin"), login,
                                                       s.FieldName("CheckBox_Is_disable_service"), Nothing, s.FieldName("ButtonUpdate"), "Add Service")
        If kind = "general" Then
            form(s.FieldName("TextBox_KeywordV1")) = name
            ' MessengerShowsSentTextAndReply expects this "reply " plus name text in the mailbox.
            form(s.FieldName("TextBox_Return_Message")) = "reply " & name
        Else
            form(s.FieldName("TextBox_KeywordV3")) = name
            form(s.FieldName("TextBox_Item_name")) = item
            form(s.FieldName("TextBox_Current_rate")) = "10"
        End If
        s.PostBack(form)
        ' forward_manager.aspx lists services as options whose text ends in ";name" and whose
        ' value is the rule, so the rule is read there.
        s.Get("forward_manager.aspx")
        Return Regex.Match(s.Html, "value=""([^""]+)"">[^<]*;" & name & "<").Groups(1).Value
    End Function

    ''' <summary>Adds a group through group.aspx and returns its group_id "Type;N".</summary>
    Private Shared Function AddGroup(ByVal s As WebSession, ByVal kind As String, ByVal name As String) As String
        ' After Add Group the type list and the id list both show the new group, and joined they
        ' form an id such as "Personal;3".
        s.Get("group.aspx?new_group=" & kind)
        s.PostBack(F(s.FieldName("TextBoxGroupName"), name, s.FieldName("CheckBoxIs_disable_group"), Nothing, s.FieldName("ButtonUpdate"), "Add Group"))
        Return Selected(s, "DropDownListGroupType") & ";" & Selected(s, "DropDownListGroupId")
    End Function

    Private Shared Sub Register(ByVal s As WebSession, ByVal name As String, ByVal kind As String)
        ' Every profile gets the password "abc12345", which the tests later use to sign in or to
        ' show that it was replaced.
        SitePages.Register(s, "?new_profile=" & kind, name, "abc12345")
        ' After a successful registration the admin lands on new_profile.aspx, so any other URL
        ' fails the test at once.
        Assert.Contains("new_profile.aspx", s.Url)
    End Sub

    Private Shared Function SignsIn(ByVal user As String, ByVal password As String) As Boolean
        ' A new session, so the admin session's sign-in cookie plays no part.
        Dim u As New WebSession(Site)
        u.Get("login.aspx?ReturnUrl=messenger.aspx")
        SignIn(u, user, password)
        ' Success means landing on the ReturnUrl page; a failed sign-in stays on login.aspx.
        Return u.Url.EndsWith("/messenger.aspx")
    End Function

    ''' <summary>Sends text from messenger.aspx and returns the mailbox.</summary>
    Private Shared Function Send(ByVal m As WebSession, ByVal text As String) As String
        ' The page is loaded only when the session is not already on it, so repeated sends post
        ' back the current messenger form.
        If Not m.Url.EndsWith("messenger.aspx") Then m.Get("messenger.aspx")
        m.PostBack(F(m.FieldName("TextBoxMessage"), text, m.FieldName("ButtonSend"), "Send"))
        ' Reads the textarea of the returned page across lines and decodes its entities; returns
        ' "" if there is no textarea.
        Return HttpUtility.HtmlDecode(Regex.Match(m.Html, "<textarea[^>]*>(.*?)</textarea>", RegexOptions.Singleline).Groups(1).Value)
    End Function

    ''' <summary>The password of the recovery mail sent to user, as the mail sink logged it.</summary>
    Private Shared Function MailedPassword(ByVal user As String) As String
        ' MAIL_LOG overrides the path; otherwise it is relative to the working directory.
        Dim log As String = If(Environment.GetEnvironmentVariable("MAIL_LOG"), "out/log/mail.log")
        ' Up to 40 reads, 250 ms apart (about ten seconds), because the mail may reach the log
        ' after the request has returned.
        For i As Integer = 1 To 40
            ' FileShare.ReadWrite lets the log be opened while the sink still has it open for
            ' writing.
            Using r As New StreamReader(New FileStream(log, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                ' The escaped user followed by a space keeps a longer address from matching, and
                ' without Singleline the password and the address must be on the same line.
                Dim m As Match = Regex.Match(r.ReadToEnd, "SERVICE IS (\d+)</TD>.* for " & Regex.Escape(user) & " ")
                If m.Success Then Return m.Groups(1).Value
            End Using
            Threading.Thread.Sleep(250)
        Next
        Throw New Exception("no recovery mail for " & user & " in " & log)
    End Function
#End Region
End Class
