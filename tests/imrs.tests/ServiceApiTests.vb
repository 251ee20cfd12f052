Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports System.Web.Security
Imports messageProtocol
Imports Xunit

''' <summary>
''' service-api.asmx as the IMRS site serves it, called like the admin pages call it: user
''' "default", its password and its key. Every test writes the whole store first, so the tests
''' of this class run one after another.
''' </summary>
Public Class ServiceApiTests
    ''' <summary>
    ''' U, P and K are the three credentials passed with every web method call.
    ''' </summary>
    Private Const U As String = "default"
    Private Const P As String = "<DEFAULT_SERVICE_PASSWORD>"
    ''' <summary>
    ''' The key is the SHA1 hash of the user, Environment.MachineName and a fixed suffix, so the
    ''' same code gives a different key on each machine.
    ''' </summary>
    Private ReadOnly K As String = FormsAuthentication.HashPasswordForStoringInConfigFile(U & Environment.MachineName & "<SERVICE_KEY_SALT>", "SHA1")
    Private ReadOnly api As New ServiceApi

    ' ---- store -------------------------------------------------------------------------------

    Private Shared Sub Add(ByVal ds As DataSet, ByVal table As String, ByVal ParamArray values() As Object)
        ' values alternate column name and value; the table and its columns must already exist,
        ' taken from the schema that getSetting returns.
        Dim row As DataRow = ds.Tables(table).NewRow
        For i As Integer = 0 To values.Length - 1 Step 2
            row(CStr(values(i))) = values(i + 1)
        Next
        ds.Tables(table).Rows.Add(row)
    End Sub

    Private Shared Sub Service(ByVal ds As DataSet, ByVal rule As String, ByVal name As String, ByVal keywords As String, ByVal login As String, Optional ByVal disabled As String = "false", Optional ByVal by As String = "Keyword")
        ' service_type is the rule's part before ";", for example "General" from "General;1";
        ' auto-forward is off, with rule "Never" and no groups.
        Add(ds, "tbl_service", "service_rule", rule, "service_type", rule.Split(";"c)(0), "service_name", name, "keyword_number_by", by,
            "keyword_number", keywords, "is_login_required", login, "is_disable_service", disabled, "update_time", Now,
            "auto_forward_groups", "", "auto_forward_rule", "Never", "is_disable_auto_forward", "true")
    End Sub

    Private Shared Sub User(ByVal ds As DataSet, ByVal login As String, ByVal mobile As String, ByVal groups As String, Optional ByVal active As Integer = 0,
                            Optional ByVal disabled As String = "false", Optional ByVal allow As Long = 20, Optional ByVal counter As Long = 0)
        ' profile_active lies active days in the past; with "10 days" of expiry, active:=20 makes
        ' a profile expired, and Counter at allow_counter means the limit is reached.
        Add(ds, "tbl_user", "login_name", login, "password", "", "user_name", login, "mobile", mobile, "groups", groups, "profile_active", Now.AddDays(-active),
            "profile_expire", "10 days", "is_disable_profile", disabled, "is_counter_bound", "true", "allow_counter", allow, "Counter", counter)
    End Sub

    ''' <summary>Writes a store with one service of each kind, two groups and five users.</summary>
    Private Function Store(Optional ByVal default_service As String = "", Optional ByVal request_port As Integer = 1) As DataSet
        ' The store is fetched only for its schema; Clear drops every row but keeps the tables and
        ' columns, so what is written is exactly the rows below.
        Dim ds As DataSet = api.getSetting(U, P, K)
        ds.Clear()
        ' keyword_number holds ";"-terminated keywords; "Hello" answers to both "hi" and "hello".
        Service(ds, "General;1", "Hello", "hi;hello;", "false")
        Add(ds, "tbl_general_service", "service_rule", "General;1", "return_message", "Hello from IMRS")
        Service(ds, "General;2", "Off", "off;", "false", "true")
        Add(ds, "tbl_general_service", "service_rule", "General;2", "return_message", "disabled service")
        Service(ds, "General;3", "Club", "club;", "true")
        Add(ds, "tbl_general_service", "service_rule", "General;3", "return_message", "Welcome to the club")
        Service(ds, "Proposal;1", "Gold", "gold;", "false")
        Add(ds, "tbl_proposal_service", "service_rule", "Proposal;1", "proposal_type", "buy", "proposal_item", "Gold",
            "proposal_rate_current", "100", "proposal_rate_min", "90", "proposal_rate_max", "110")
        Service(ds, "Request;1", "Ask", "ask;", "false")
        Add(ds, "tbl_request_service", "service_rule", "Request;1", "request_address_by", "IP Address", "request_address", "127.0.0.1",
            "request_port", CStr(request_port), "service_user", "", "user_password", "")
        Service(ds, "Broadcast/Forward;1", "All", "all;", "false")
        Add(ds, "tbl_forward_brodcast_service", "service_rule", "Broadcast/Forward;1", "forward_type", "All Users", "forward", "")
        Service(ds, "Broadcast/Forward;2", "Team", "team;", "false")
        Add(ds, "tbl_forward_brodcast_service", "service_rule", "Broadcast/Forward;2", "forward_type", "Group", "forward", "Public;1;Team~")
        ' A service keyed by mobile number: its keyword is alice's number, so any text she sends
        ' from it is relayed.
        Service(ds, "Broadcast/Forward;3", "Relay", "5550001;", "false", by:="Mobile Number")
        Add(ds, "tbl_forward_brodcast_service", "service_rule", "Broadcast/Forward;3", "forward_type", "Mobile Number", "forward", "5559999")
        Service(ds, "Broadcast/Forward;4", "Mail", "mail;", "false")
        Add(ds, "tbl_forward_brodcast_service", "service_rule", "Broadcast/Forward;4", "forward_type", "E mail Address", "forward", "boss@example.com")
        ' service_subscribe entries are "Type;N;name~"; both groups subscribe to Club, but
        ' Public;2 is disabled.
        Add(ds, "tbl_group", "group_id", "Public;1", "group_type", "Public", "group_name", "Team", "is_disable_group", "false", "service_subscribe", "General;3;Club~")
        Add(ds, "tbl_group", "group_id", "Public;2", "group_type", "Public", "group_name", "Closed", "is_disable_group", "true", "service_subscribe", "General;3;Club~")
        User(ds, "alice", "5550001", "Public;1;Team~", allow:=2)
        User(ds, "bob", "", "Public;2;Closed~")
        User(ds, "carol", "", "Public;1;Team~", active:=20)
        User(ds, "dave", "", "Public;1;Team~", disabled:="true")
        User(ds, "erin", "", "Public;1;Team~", allow:=5, counter:=5)
        ' An empty default_service means that unmatched text gets no default answer.
        Add(ds, "tbl_setting", "default_service", default_service)
        Assert.True(api.updateSetting(U, P, ds, K))
        Return ds
    End Function

    ''' <summary>Sends text as the messenger page does and returns the engine's answers.</summary>
    Private Function Send(ByVal text As String, Optional ByVal from As String = "127.0.0.1@messenger") As List(Of message)
        ' The message is built and packed as the messenger page does; sourceAddress names the
        ' sender, either an anonymous "IP@messenger" or a login name or mobile number.
        Dim msg As New message
        msg.messageString = text
        msg.messageType = "text/request"
        msg.sourceAddress = from
        Dim answers As message() = api.getMessage(U, P, msg.Pack, K)
        ' A refused or empty answer (Nothing) becomes an empty list.
        Return If(answers, {}).ToList
    End Function

    Private Function Reply(ByVal text As String, Optional ByVal from As String = "127.0.0.1@messenger") As String
        Dim answers As List(Of message) = Send(text, from)
        ' Exactly one answer is expected, a reply addressed back to the sender.
        Assert.Equal(1, answers.Count)
        Assert.Equal("text/reply", answers(0).messageType)
        Assert.Equal(from, answers(0).sourceAddress)
        Return answers(0).messageString
    End Function

    ' ---- web methods -------------------------------------------------------------------------

    <Fact> Public Sub GetSetting_hands_back_the_store_as_read()
        Store()
        Dim ds As DataSet = api.getSetting(U, P, K)
        Assert.Equal(5, ds.Tables("tbl_user").Rows.Count)
        Assert.Equal("Hello from IMRS", ds.Tables("tbl_general_service").Select("service_rule = 'General;1'")(0)("return_message"))
        ' Rows come back in state Added: a page may delete them while it walks the table.
        Assert.True(ds.Tables("tbl_service").Rows.Cast(Of DataRow).All(Function(r) r.RowState = DataRowState.Added))
    End Sub

    <Fact> Public Sub UpdateSetting_writes_the_store_without_deleted_rows()
        Dim ds As DataSet = Store()
        ' AcceptChanges makes the rows Unchanged, so Delete marks bob Deleted instead of dropping
        ' an Added row; the write must leave him out, taking the users from 5 to 4.
        ds.AcceptChanges()
        ds.Tables("tbl_user").Select("login_name = 'bob'")(0).Delete()
        ds.Tables("tbl_group").Select("group_id = 'Public;2'")(0)("group_name") = "Renamed"
        Assert.True(api.updateSetting(U, P, ds, K))
        Dim back As DataSet = api.getSetting(U, P, K)
        Assert.Empty(back.Tables("tbl_user").Select("login_name = 'bob'"))
        Assert.Equal(4, back.Tables("tbl_user").Rows.Count)
        Assert.Equal("Renamed", back.Tables("tbl_group").Select("group_id = 'Public;2'")(0)("group_name"))
    End Sub

    <Fact> Public Sub UpdateProposal_and_GetProposal_keep_the_proposals()
        ' Proposals are a separate store, emptied and refilled by this test alone.
        Dim ds As DataSet = api.getProposal(U, P, K)
        ds.Clear()
        Add(ds, "tbl_proposal", "proposal_date_time", Now, "proposal_item", "Gold", "contect_person", "alice")
        Add(ds, "tbl_proposal", "proposal_date_time", Now, "proposal_item", "Silver", "contect_person", "bob")
        ds.AcceptChanges()
        ' Row 1 (Silver, bob) is marked Deleted, so only alice's row should come back.
        ds.Tables("tbl_proposal").Rows(1).Delete()
        Assert.True(api.updateProposal(U, P, ds, K))
        Dim back As DataSet = api.getProposal(U, P, K)
        Assert.Equal(1, back.Tables("tbl_proposal").Rows.Count)
        Assert.Equal("alice", back.Tables("tbl_proposal").Rows(0)("contect_person"))
    End Sub

    <Fact> Public Sub GetMessage_answers_the_keyword_case_insensitively()
        Store()
        ' The first word "HELLO" matches "hello" in General;1's keywords in spite of its case.
        Assert.Equal("Hello from IMRS", Reply("HELLO there"))
        ' A disabled service is not matched, and without a default service the keyword is unknown.
        Assert.Equal("unknown keyword: off", Reply("off now"))
    End Sub

    <Fact> Public Sub Refuses_a_wrong_key_or_password()
        Dim ds As DataSet = Store()
        Dim msg As New message
        msg.messageString = "hello"
        ' Each pair is (password, key): the right password with a wrong key, then a wrong password
        ' with the right key.
        For Each bad As String() In {New String() {P, "x" & K}, New String() {"wrong", K}}
            Assert.Null(api.getSetting(U, bad(0), bad(1)))
            Assert.False(api.updateSetting(U, bad(0), ds, bad(1)))
            Assert.Null(api.getProposal(U, bad(0), bad(1)))
            ' The proposals come from a good call, so only the bad credentials can make the update
            ' fail.
            Assert.False(api.updateProposal(U, bad(0), api.getProposal(U, P, K), bad(1)))
            Assert.Null(api.getMessage(U, bad(0), msg.Pack, bad(1)))
        Next
    End Sub

    ' ---- engine rules ------------------------------------------------------------------------

    <Fact> Public Sub Default_service_answers_what_no_keyword_matches()
        ' default_service names a service as "Type;N;name".
        Store("General;1;Hello")
        Assert.Equal("Hello from IMRS", Reply("what is new"))
        ' "off" names only the disabled General;2, so the default service answers it.
        Assert.Equal("Hello from IMRS", Reply("off"))
    End Sub

    <Fact> Public Sub Login_service_answers_only_a_valid_subscribed_user_under_its_counter()
        Store()
        Assert.Contains("needs a registered user", Reply("club"))
        ' Each refusal matches one user set up in Store: dave disabled, carol active 20 days ago
        ' with 10 days of expiry, erin at 5 of 5, and bob only in the disabled group Public;2.
        Assert.Equal("your profile is disabled", Reply("club", "dave"))
        Assert.Equal("your profile has expired", Reply("club", "carol"))
        Assert.Equal("your message limit is reached", Reply("club", "erin"))
        Assert.Contains("not subscribed", Reply("club", "bob"))
        ' alice may send two: by login name, then by mobile number; each answer counts.
        Assert.Equal("Welcome to the club", Reply("club", "alice"))
        ' "Club" in a different case, sent from alice's mobile number, is counted to alice.
        Assert.Equal("Welcome to the club", Reply("Club", "5550001"))
        ' The counter comes back as a Long, 2 after the two answers.
        Assert.Equal(2L, api.getSetting(U, P, K).Tables("tbl_user").Select("login_name = 'alice'")(0)("Counter"))
        Assert.Equal("your message limit is reached", Reply("club", "alice"))
    End Sub

    <Fact> Public Sub Proposal_records_a_rate_and_replies_the_rates()
        Store()
        Dim none As DataSet = api.getProposal(U, P, K)
        none.Clear()
        ' The proposal store is emptied so that the rows read below are only this test's; the
        ' update's result is not checked.
        api.updateProposal(U, P, none, K)
        ' Without a rate the reply lists the service's stored current, minimum and maximum.
        Assert.Equal("buy Gold: current 100, min 90, max 110", Reply("gold"))
        ' 120 is above the maximum of 110, so it becomes both the current rate and the new
        ' maximum; 80 then lowers the minimum from 90 to 80.
        Assert.Equal("buy Gold: current 120, min 90, max 120", Reply("gold 120", "alice"))
        Assert.Equal("buy Gold: current 80, min 80, max 120", Reply("gold 80", "bob"))
        Dim rows As IEnumerable(Of DataRow) = api.getProposal(U, P, K).Tables("tbl_proposal").Rows.Cast(Of DataRow)
        ' Rows are read back in the order they were recorded, as "person rate".
        Assert.Equal({"alice 120", "bob 80"}, rows.Select(Function(r) r("contect_person") & " " & r("proposal_rate")).ToArray)
        Assert.Equal("120", api.getSetting(U, P, K).Tables("tbl_proposal_service").Rows(0)("proposal_rate_max"))
    End Sub

    <Fact> Public Sub Request_passes_the_text_to_its_server_and_replies_the_answer()
        ' Port 0 lets the system choose a free port, read back from LocalEndpoint and written into
        ' Request;1.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port As Integer = CType(listener.LocalEndpoint, IPEndPoint).Port
        ' The server accepts one connection, reads one line and answers "answer to " plus that
        ' line; the keyword "ask" is removed before the text is sent.
        Dim server As New Thread(Sub()
                                     Using client As TcpClient = listener.AcceptTcpClient
                                         Dim line As String = New StreamReader(client.GetStream).ReadLine
                                         Dim w As New StreamWriter(client.GetStream)
                                         w.WriteLine("answer to " & line)
                                         w.Flush()
                                     End Using
                                 End Sub)
        server.Start()
        Store(request_port:=port)
        Assert.Equal("answer to weather today", Reply("ask weather today"))
        ' Join waits until the single answer is written; after Stop nothing listens on the port,
        ' so the next ask gets an error reply.
        server.Join()
        listener.Stop()
        Assert.StartsWith("request service error:", Reply("ask again"))
    End Sub

    <Fact> Public Sub Broadcast_forward_queues_one_message_per_target_and_acknowledges()
        Store()
        Dim all As List(Of message) = Send("all meeting at five", "alice")
        ' Forwards carry the target in sourceAddress, as a mobile number when the user has one,
        ' else the login name; the disabled dave is left out.
        Assert.Equal({"5550001", "bob", "carol", "erin"}, all.Where(Function(m) m.messageType = "text/forward").Select(Function(m) m.sourceAddress).ToArray)
        ' A forward's text is the sender, a colon and the text without its keyword.
        Assert.Equal("alice: meeting at five", all(0).messageString)
        ' After the forwards comes one acknowledgement to the sender, counting the four targets.
        Assert.Equal("message forwarded to 4 recipient(s)", all.Last.messageString)
        Assert.Equal("alice", all.Last.sourceAddress)

        Dim team As List(Of message) = Send("team hi", "bob")
        ' The Team group reaches Public;1's members; bob belongs only to Public;2 and dave is
        ' disabled.
        Assert.Equal({"5550001", "carol", "erin"}, team.Where(Function(m) m.messageType = "text/forward").Select(Function(m) m.sourceAddress).ToArray)

        ' keyed by mobile number: the sender triggers it and the whole text goes on.
        Dim relay As List(Of message) = Send("call me back", "5550001")
        Assert.Equal("5559999", relay(0).sourceAddress)
        ' The relay keeps the whole text, since the keyword was the sender's number and not a word
        ' of the message.
        Assert.Equal("5550001: call me back", relay(0).messageString)
    End Sub

    <Fact> Public Sub Broadcast_forward_mails_the_text_to_an_address()
        Store()
        ' MAIL_LOG overrides the path; the default climbs four directories from the working
        ' directory.
        Dim mail_log As String = If(Environment.GetEnvironmentVariable("MAIL_LOG"), "../../../../out/log/mail.log")
        ' A fresh GUID in the text makes the logged line this test's alone.
        Dim token As String = "report " & Guid.NewGuid.ToString("N")
        Assert.Equal("message mailed to boss@example.com", Reply("mail " & token, "alice"))
        Dim logged As Boolean = False
        ' Up to 50 checks, 100 ms apart (about five seconds); File.Exists covers a log the sink
        ' has not yet created.
        For i As Integer = 1 To 50
            logged = File.Exists(mail_log) AndAlso File.ReadAllText(mail_log).Contains("alice: " & token)
            If logged Then Exit For
            Thread.Sleep(100)
        Next
        Assert.True(logged, "mail not in " & mail_log)
    End Sub
End Class
