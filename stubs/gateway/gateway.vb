' Stand-in for the NetShell and StarLink SMS gateway servers: a .NET Remoting server on
' 127.0.0.1, started as "mono gateway.exe PORT" from its data folder. Its state lives in files
' of that folder: accounts.xml (accounts, balances, application keys; copied from the exe's
' folder on first start), config.xml (the NetShell configuration: credit and blocked rules),
' pending.xml (inbox messages and delivery reports not yet read) and outbox.txt (what was sent
' to numbers outside the gateway's accounts).
'
' A rule's mask is a pattern of mobile numbers, matched against the start of the number with
' VB's Like operator: "0300" matches every number starting 0300, "03??555" uses "?" for any one
' digit, "*" stands for any run. An empty mask matches nothing. The rules of config.xml apply to
' what both gateways send.
Imports System.IO
Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Channels.Tcp

Module gateway_server

    Sub Main(ByVal args() As String)
        Dim port As Integer = 8084
        If args.Length > 0 Then port = CInt(args(0))

        ' the shipped accounts go into the data folder on first start
        If Not File.Exists(gateway_store.ACCOUNTS_FILE) Then
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, gateway_store.ACCOUNTS_FILE), gateway_store.ACCOUNTS_FILE)
        End If

        Dim props As New Hashtable
        props("port") = port
        props("bindTo") = "127.0.0.1"
        ChannelServices.RegisterChannel(New TcpChannel(props, Nothing, Nothing), False)
        RemotingConfiguration.RegisterWellKnownServiceType(GetType(service.netshell.ServiceNeXT), "netshell.rem", WellKnownObjectMode.Singleton)
        RemotingConfiguration.RegisterWellKnownServiceType(GetType(service.starlink.ServiceNeXT), "starlink.rem", WellKnownObjectMode.Singleton)

        Console.WriteLine("gateway listening on tcp://127.0.0.1:" & port & "/netshell.rem and /starlink.rem, data in " & Directory.GetCurrentDirectory())
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

End Module
