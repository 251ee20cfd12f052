' Stand-in for the NetShell and StarLink SMS gateway servers: the state both services share,
' kept in files of the current (data) folder.
Imports System.IO
Imports System.Globalization
Imports service.netshell

''' <summary>
''' Holds the state both gateway services share, reread from the data folder's files on every call,
''' so a file edited between calls takes effect at once. Each function that checks a login does its
''' whole read, check and write under store_lock, and finds the account by user, password and
''' gateway together. In send, blocked rules are checked first, then the text, then the first active
''' matching credit rule sets the charge (else 1). The balance is deducted and saved before delivery
''' to an inbox or the outbox file. take_pending deletes what it hands over and rewrites pending.xml
''' only when it took something.
''' </summary>
Module gateway_store

    Public Const ACCOUNTS_FILE As String = "accounts.xml"
    Const CONFIG_FILE As String = "config.xml"
    Const PENDING_FILE As String = "pending.xml"
    Const OUTBOX_FILE As String = "outbox.txt"
    Const BAD_LOGIN As String = "Error: invalid user or password."

    ' every call of either service works on the files under this lock
    Public ReadOnly store_lock As New Object

    Function load_accounts() As DataSet
        Dim ds As New DataSet
        ds.ReadXml(ACCOUNTS_FILE)
        Return ds
    End Function

    ''' <summary>The account row of user on this gateway when the password is right, else Nothing.</summary>
    Function find_account(ByVal accounts As DataSet, ByVal gateway As String, ByVal user As String, ByVal password As String) As DataRow
        For Each row As DataRow In accounts.Tables("account").Rows
            If row("user").Equals(user) AndAlso row("password").Equals(password) AndAlso row("gateway").Equals(gateway) Then
                Return row
            End If
        Next
        Return Nothing
    End Function

    Function balance_of(ByVal account As DataRow) As Decimal
        Return Decimal.Parse(CStr(account("balance")), CultureInfo.InvariantCulture)
    End Function

    Public Function is_valid(ByVal gateway As String, ByVal user As String, ByVal password As String, ByVal appKey As String) As Boolean
        SyncLock store_lock
            Dim accounts As DataSet = load_accounts()
            If find_account(accounts, gateway, user, password) Is Nothing Then Return False
            For Each row As DataRow In accounts.Tables("application").Rows
                If row("app_key").Equals(appKey) Then Return True
            Next
            Return False
        End SyncLock
    End Function

    Public Function information(ByVal gateway As String, ByVal user As String, ByVal password As String) As String
        SyncLock store_lock
            Dim account As DataRow = find_account(load_accounts(), gateway, user, password)
            If account Is Nothing Then Return BAD_LOGIN
            Return "account " & user & ", mobile # " & account("mobile") & ", balance " & balance_of(account).ToString(CultureInfo.InvariantCulture) & " credit."
        End SyncLock
    End Function

    Public Function load_config() As netshell_ds
        Dim ds As New netshell_ds
        If File.Exists(CONFIG_FILE) Then ds.ReadXml(CONFIG_FILE)
        Return ds
    End Function

    Public Function get_config(ByVal gateway As String, ByVal user As String, ByVal password As String) As netshell_ds
        SyncLock store_lock
            If find_account(load_accounts(), gateway, user, password) Is Nothing Then Return Nothing
            Return load_config()
        End SyncLock
    End Function

    Public Function set_config(ByVal gateway As String, ByVal user As String, ByVal password As String, ByVal xml As String) As String
        SyncLock store_lock
            If find_account(load_accounts(), gateway, user, password) Is Nothing Then Return BAD_LOGIN
            Try
                Dim ds As New netshell_ds
                ds.ReadXml(New StringReader(xml))
                ds.WriteXml(CONFIG_FILE)
                Return "configuration saved: " & ds.tblCreditRule.Rows.Count & " credit rule(s), " & ds.tblBlockedRule.Rows.Count & " blocked rule(s)."
            Catch ex As Exception
                Return "Error: configuration not saved, " & ex.Message
            End Try
        End SyncLock
    End Function

    ''' <summary>True when mobile starts with what the mask describes (see gateway.vb).</summary>
    Function mask_matches(ByVal mask As String, ByVal mobile As String) As Boolean
        If mask.Trim.Length = 0 Then Return False
        Try
            Return mobile.Trim Like mask.Trim & "*"
        Catch ex As ArgumentException
            Return False
        End Try
    End Function

    Function load_pending() As DataTable
        Dim t As New DataTable("pending")
        t.Columns.Add("user")
        t.Columns.Add("kind")
        t.Columns.Add("text")
        If File.Exists(PENDING_FILE) Then t.ReadXml(PENDING_FILE)
        Return t
    End Function

    Sub add_pending(ByVal pending As DataTable, ByVal user As String, ByVal kind As String, ByVal text As String)
        pending.Rows.Add(user, kind, text)
    End Sub

    ''' <summary>Hands over and clears what is pending of this kind for user, joined with "^".</summary>
    Public Function take_pending(ByVal gateway As String, ByVal user As String, ByVal password As String, ByVal kind As String, ByVal none As String) As String
        SyncLock store_lock
            If find_account(load_accounts(), gateway, user, password) Is Nothing Then Return BAD_LOGIN
            Dim pending As DataTable = load_pending()
            Dim taken As New List(Of String)
            For Each row As DataRow In pending.Select()
                If row("user").Equals(user) AndAlso row("kind").Equals(kind) Then
                    taken.Add(CStr(row("text")))
                    row.Delete()
                End If
            Next
            If taken.Count = 0 Then Return none
            pending.AcceptChanges()
            pending.WriteXml(PENDING_FILE, XmlWriteMode.WriteSchema)
            Return String.Join("^", taken.ToArray())
        End SyncLock
    End Function

    ''' <summary>
    ''' One message from the account user: refused for a blocked number, charged by the first
    ''' active credit rule whose mask matches (else 1 credit), handed to the account whose mobile
    ''' number it is (inbox, when inbox is set) or to the outbox file, with a delivery report
    ''' queued for the sender when deliveryReport is "True".
    ''' </summary>
    Public Function send(ByVal gateway As String, ByVal originator As String, ByVal mobile As String, ByVal text As String, ByVal user As String, ByVal password As String, ByVal deliveryReport As String, ByVal flash As String, ByVal isGoodText As Boolean, ByVal inbox As Boolean) As String
        SyncLock store_lock
            Dim accounts As DataSet = load_accounts()
            Dim account As DataRow = find_account(accounts, gateway, user, password)
            If account Is Nothing Then Return BAD_LOGIN
            mobile = mobile.Trim
            Dim report As Boolean = String.Equals(deliveryReport, "True", StringComparison.OrdinalIgnoreCase)
            Dim pending As DataTable = load_pending()

            Dim config As netshell_ds = load_config()
            For Each rule As netshell_ds.tblBlockedRuleRow In config.tblBlockedRule.Rows
                If Not rule.Isis_rule_activeNull AndAlso rule.is_rule_active AndAlso Not rule.IsmaskNull AndAlso mask_matches(rule.mask, mobile) Then
                    Return "Error: mobile # " & mobile & " is blocked, unable to send message."
                End If
            Next

            If Not isGoodText Then
                If report Then
                    add_pending(pending, user, "report", "bad message recive from " & user & ", unable to send message.")
                    pending.WriteXml(PENDING_FILE, XmlWriteMode.WriteSchema)
                End If
                Return "Error: bad message to mobile # " & mobile & ", unable to send message."
            End If

            Dim credit As Decimal = 1
            For Each rule As netshell_ds.tblCreditRuleRow In config.tblCreditRule.Rows
                If Not rule.Isis_rule_activeNull AndAlso rule.is_rule_active AndAlso Not rule.IsmaskNull AndAlso Not rule.IscreditNull AndAlso mask_matches(rule.mask, mobile) Then
                    credit = rule.credit
                    Exit For
                End If
            Next
            Dim balance As Decimal = balance_of(account)
            If balance < credit Then
                Return "Error: not enough credit to send to mobile # " & mobile & ", balance " & balance.ToString(CultureInfo.InvariantCulture) & ", message needs " & credit.ToString(CultureInfo.InvariantCulture) & "."
            End If
            balance -= credit
            account("balance") = balance.ToString(CultureInfo.InvariantCulture)
            accounts.WriteXml(ACCOUNTS_FILE)

            If originator Is Nothing OrElse originator.Trim.Length = 0 Then originator = CStr(account("mobile"))
            Dim receiver As DataRow = Nothing
            If inbox Then
                For Each row As DataRow In accounts.Tables("account").Rows
                    If row("mobile").Equals(mobile) Then receiver = row
                Next
            End If
            If receiver IsNot Nothing Then
                add_pending(pending, CStr(receiver("user")), "inbox", text & "~" & originator.Trim)
            Else
                File.AppendAllText(OUTBOX_FILE, Now.ToString("s") & vbTab & gateway & vbTab & user & vbTab & originator & vbTab & mobile & vbTab & "flash=" & flash & vbTab & text & Environment.NewLine)
            End If
            If report Then
                add_pending(pending, user, "report", "message recive from " & user & ", delivered to mobile # " & mobile & ".")
            End If
            pending.WriteXml(PENDING_FILE, XmlWriteMode.WriteSchema)

            Return "message sent to mobile # " & mobile & ", " & credit.ToString(CultureInfo.InvariantCulture) & " credit charged, balance " & balance.ToString(CultureInfo.InvariantCulture) & "."
        End SyncLock
    End Function

End Module
