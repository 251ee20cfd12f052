' Stands in for the IMRS engine library (namespace imrs.engine): keeps the settings (ds_service)
' and proposals (ds_proposal) as XML files in its data folder and answers incoming messages by
' the services set up in the IMRS admin pages. Every message it hands back carries in
' sourceAddress the address it goes to: the sender for a reply ("text/reply"), the target for a
' forwarded message ("text/forward").
Imports System.IO
Imports System.Net
Imports System.Net.Mail
Imports System.Net.Sockets
Imports messageProtocol

Namespace imrs.engine
    Public Class ServiceGx
        Public key As String
        Public smtp_host As String
        Public smtp_port As Integer
        Public smtp_user As String
        Public smtp_password As String

        Private Shared store_lock As New Object
        Private setting_file As String
        Private proposal_file As String

        Public Sub New(ByVal dataPath As String)
            dataPath = dataPath.Replace("\"c, Path.DirectorySeparatorChar)
            Directory.CreateDirectory(dataPath)
            setting_file = Path.Combine(dataPath, "ds_service.xml")
            proposal_file = Path.Combine(dataPath, "ds_proposal.xml")
            SyncLock store_lock
                If Not File.Exists(setting_file) Then
                    ' A new store starts with its one settings row.
                    Dim ds As New ds_service
                    Dim row As ds_service.tbl_settingRow = ds.tbl_setting.Newtbl_settingRow
                    row.default_service = ""
                    ds.tbl_setting.Addtbl_settingRow(row)
                    ds.WriteXml(setting_file)
                End If
            End SyncLock
        End Sub

#Region "store"
        ' Rows come back as ReadXml leaves them (state Added).
        Public ReadOnly Property setting() As ds_service
            Get
                Dim ds As New ds_service
                SyncLock store_lock
                    ds.ReadXml(setting_file)
                End SyncLock
                Return ds
            End Get
        End Property

        Public Function update_setting(ByVal ds As ds_service) As Boolean
            Return save(ds, setting_file)
        End Function

        Public Function getProposal() As ds_proposal
            Dim ds As New ds_proposal
            SyncLock store_lock
                If File.Exists(proposal_file) Then ds.ReadXml(proposal_file)
            End SyncLock
            Return ds
        End Function

        Public Function updateProposal(ByVal ds As ds_proposal) As Boolean
            Return save(ds, proposal_file)
        End Function

        Private Function save(ByVal ds As DataSet, ByVal file_name As String) As Boolean
            If IsNothing(ds) Then Return False
            ' Deleted rows are dropped, the rest is written.
            Dim copy As DataSet = ds.Copy
            copy.AcceptChanges()
            SyncLock store_lock
                copy.WriteXml(file_name)
            End SyncLock
            Return True
        End Function
#End Region

#Region "engine"
        Public Function getMessage(ByVal packet As Byte()) As Queue
            Dim q As New Queue
            Dim msg As message = message.UnPack(packet)
            Dim sender As String = msg.sourceAddress & ""
            Dim text As String = (msg.messageString & "").Trim
            Dim word As String = text.Split(New Char() {" "c, ControlChars.Tab, ControlChars.Cr, ControlChars.Lf})(0)
            Dim rest As String = text.Substring(word.Length).Trim

            SyncLock store_lock
                Dim ds As ds_service = setting
                Dim svc As ds_service.tbl_serviceRow = Nothing
                For Each row As ds_service.tbl_serviceRow In ds.tbl_service
                    If v(row, "is_disable_service") <> "true" Then
                        ' A Broadcast/Forward service keyed by "Mobile Number" is triggered by the sender.
                        Dim by_mobile As Boolean = v(row, "service_type") = "Broadcast/Forward" And v(row, "keyword_number_by") = "Mobile Number"
                        Dim trigger As String = If(by_mobile, sender, word)
                        For Each k As String In v(row, "keyword_number").Split(";"c)
                            If k.Trim.Length > 0 AndAlso String.Equals(k.Trim, trigger, StringComparison.OrdinalIgnoreCase) Then svc = row
                        Next
                        If Not IsNothing(svc) Then
                            If by_mobile Then rest = text
                            Exit For
                        End If
                    End If
                Next
                If IsNothing(svc) Then
                    ' The default service ("rule;name") answers the whole text.
                    Dim def() As String = {}
                    If ds.tbl_setting.Rows.Count > 0 Then def = v(ds.tbl_setting.Rows(0), "default_service").Split(";"c)
                    If def.Length >= 2 Then svc = ds.tbl_service.FindByservice_rule(def(0) & ";" & def(1))
                    If IsNothing(svc) OrElse v(svc, "is_disable_service") = "true" Then
                        q.Enqueue(reply("unknown keyword: " & word, sender))
                        Return q
                    End If
                    rest = text
                End If

                Dim rule As String = svc.service_rule
                Dim changed As Boolean = False
                Dim user As ds_service.tbl_userRow = Nothing
                If v(svc, "is_login_required") = "true" Then
                    For Each u As ds_service.tbl_userRow In ds.tbl_user
                        If u.login_name = sender Or (v(u, "mobile").Length > 0 And v(u, "mobile") = sender) Then user = u
                    Next
                    Dim refusal As String = ""
                    If IsNothing(user) Then
                        refusal = "service " & v(svc, "service_name") & " needs a registered user"
                    ElseIf v(user, "is_disable_profile") = "true" Then
                        refusal = "your profile is disabled"
                    ElseIf expired(user) Then
                        refusal = "your profile has expired"
                    ElseIf v(user, "is_counter_bound") = "true" And Val(v(user, "Counter")) >= Val(v(user, "allow_counter")) Then
                        refusal = "your message limit is reached"
                    ElseIf Not subscribed(ds, user, rule) Then
                        refusal = "you are not subscribed to service " & v(svc, "service_name")
                    End If
                    If refusal.Length > 0 Then
                        q.Enqueue(reply(refusal, sender))
                        Return q
                    End If
                End If

                Select Case v(svc, "service_type")
                    Case "General"
                        q.Enqueue(reply(ds.tbl_general_service.FindByservice_rule(rule).return_message, sender))
                    Case "Proposal"
                        Dim p As ds_service.tbl_proposal_serviceRow = ds.tbl_proposal_service.FindByservice_rule(rule)
                        If IsNumeric(rest) Then
                            Dim pds As ds_proposal = getProposal()
                            Dim r As ds_proposal.tbl_proposalRow = pds.tbl_proposal.Newtbl_proposalRow
                            r.proposal_date_time = Now
                            r.service_rule = rule
                            r.proposal_type = p.proposal_type
                            r.proposal_item = p.proposal_item
                            r.proposal_rate = rest
                            r.contect_person = sender
                            pds.tbl_proposal.Addtbl_proposalRow(r)
                            updateProposal(pds)
                            p.proposal_rate_current = rest
                            If CDbl(rest) < CDbl(p.proposal_rate_min) Then p.proposal_rate_min = rest
                            If CDbl(rest) > CDbl(p.proposal_rate_max) Then p.proposal_rate_max = rest
                            changed = True
                        End If
                        q.Enqueue(reply(p.proposal_type & " " & p.proposal_item & ": current " & p.proposal_rate_current & ", min " & p.proposal_rate_min & ", max " & p.proposal_rate_max, sender))
                    Case "Request"
                        Dim r As ds_service.tbl_request_serviceRow = ds.tbl_request_service.FindByservice_rule(rule)
                        Dim answer As String
                        Try
                            Using client As New TcpClient(r.request_address, CInt(r.request_port))
                                client.ReceiveTimeout = 10000
                                Dim w As New StreamWriter(client.GetStream)
                                w.WriteLine(rest)
                                w.Flush()
                                answer = New StreamReader(client.GetStream).ReadLine & ""
                            End Using
                        Catch ex As Exception
                            answer = "request service error: " & ex.Message
                        End Try
                        q.Enqueue(reply(answer, sender))
                    Case "Broadcast/Forward"
                        Dim f As ds_service.tbl_forward_brodcast_serviceRow = ds.tbl_forward_brodcast_service.FindByservice_rule(rule)
                        If f.forward_type = "E mail Address" Then
                            Try
                                Dim smtp As New SmtpClient(smtp_host, smtp_port)
                                If Not String.IsNullOrEmpty(smtp_user) Then smtp.Credentials = New NetworkCredential(smtp_user, smtp_password)
                                Dim mail_from As String = "imrs@localhost"
                                If (smtp_user & "").Contains("@") Then mail_from = smtp_user
                                smtp.Send(mail_from, f.forward, v(svc, "service_name"), sender & ": " & rest)
                                q.Enqueue(reply("message mailed to " & f.forward, sender))
                            Catch ex As Exception
                                q.Enqueue(reply("mail error: " & ex.Message, sender))
                            End Try
                        Else
                            Dim targets As New List(Of String)
                            If f.forward_type = "Mobile Number" Then
                                For Each m As String In v(f, "forward").Split(";"c)
                                    If m.Trim.Length > 0 Then targets.Add(m.Trim)
                                Next
                            Else
                                ' "All Users", or the users of the groups in forward ("group_id;name~").
                                Dim groups As List(Of String) = group_ids(v(f, "forward"))
                                For Each u As ds_service.tbl_userRow In ds.tbl_user
                                    If v(u, "is_disable_profile") <> "true" And (f.forward_type = "All Users" OrElse group_ids(v(u, "groups")).Exists(Function(g) groups.Contains(g))) Then
                                        If v(u, "mobile").Length > 0 Then targets.Add(u.mobile) Else targets.Add(u.login_name)
                                    End If
                                Next
                            End If
                            For Each t As String In targets
                                q.Enqueue(create(sender & ": " & rest, "text/forward", t))
                            Next
                            q.Enqueue(reply("message forwarded to " & targets.Count & " recipient(s)", sender))
                        End If
                End Select

                If Not IsNothing(user) Then
                    user.Counter = Val(v(user, "Counter")) + 1
                    changed = True
                End If
                If changed Then update_setting(ds)
            End SyncLock
            Return q
        End Function

        ' A profile runs profile_expire ("10 days", "2 weeks", "1 month", "1 year") from profile_active.
        Private Shared Function expired(ByVal u As ds_service.tbl_userRow) As Boolean
            Dim p() As String = v(u, "profile_expire").Trim.Split(" "c)
            If IsDBNull(u("profile_active")) Or p.Length < 2 OrElse Not IsNumeric(p(0)) Then Return False
            Dim till As Date = u.profile_active
            Select Case p(1).ToLower.Substring(0, 1)
                Case "d" : till = till.AddDays(CInt(p(0)))
                Case "w" : till = till.AddDays(7 * CInt(p(0)))
                Case "m" : till = till.AddMonths(CInt(p(0)))
                Case "y" : till = till.AddYears(CInt(p(0)))
            End Select
            Return Now > till
        End Function

        ' The user is in an enabled group whose service_subscribe ("rule;name~") lists the service.
        Private Shared Function subscribed(ByVal ds As ds_service, ByVal u As ds_service.tbl_userRow, ByVal rule As String) As Boolean
            For Each id As String In group_ids(v(u, "groups"))
                Dim g As ds_service.tbl_groupRow = ds.tbl_group.FindBygroup_id(id)
                If Not IsNothing(g) AndAlso v(g, "is_disable_group") <> "true" Then
                    For Each s As String In v(g, "service_subscribe").Split("~"c)
                        If s.StartsWith(rule & ";") Then Return True
                    Next
                End If
            Next
            Return False
        End Function

        ' The group_ids ("type;id") of a "~"-separated list of "type;id;name" entries.
        Private Shared Function group_ids(ByVal list As String) As List(Of String)
            Dim ids As New List(Of String)
            For Each entry As String In list.Split("~"c)
                Dim p() As String = entry.Split(";"c)
                If p.Length >= 2 Then ids.Add(p(0) & ";" & p(1))
            Next
            Return ids
        End Function

        Private Shared Function v(ByVal row As DataRow, ByVal column As String) As String
            Return row(column).ToString
        End Function

        Private Shared Function reply(ByVal text As String, ByVal address As String) As message
            Return create(text, "text/reply", address)
        End Function

        Private Shared Function create(ByVal text As String, ByVal type As String, ByVal address As String) As message
            Dim m As New message
            m.messageString = text
            m.messageType = type
            m.sourceAddress = address
            Return m
        End Function
#End Region
    End Class
End Namespace
