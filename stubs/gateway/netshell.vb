' Stand-in for the NetShell SMS gateway server: the remote object its clients call.
Namespace service.netshell

    Public Class ServiceNeXT
        Inherits MarshalByRefObject

        Const GATEWAY As String = "netshell"

        ' the singleton lives as long as the server
        Public Overrides Function InitializeLifetimeService() As Object
            Return Nothing
        End Function

        Public Function is_valid_user(ByVal user As String, ByVal password As String, ByVal appKey As String) As Boolean
            Return gateway_store.is_valid(GATEWAY, user, password, appKey)
        End Function

        Public Function account_information(ByVal user As String, ByVal password As String) As String
            Return gateway_store.information(GATEWAY, user, password)
        End Function

        Public Function account_reports(ByVal user As String, ByVal password As String) As String
            Return gateway_store.take_pending(GATEWAY, user, password, "report", "no report is pending for reading.")
        End Function

        ''' <summary>The credit and blocked rules; Nothing for a wrong user or password.</summary>
        Public Function get_config(ByVal user As String, ByVal password As String) As netshell_ds
            Return gateway_store.get_config(GATEWAY, user, password)
        End Function

        ''' <summary>Replaces the rules with those of xml (netshell_ds.GetXml).</summary>
        Public Function set_config(ByVal user As String, ByVal password As String, ByVal xml As String) As String
            Return gateway_store.set_config(GATEWAY, user, password, xml)
        End Function

        ''' <summary>pduText is the message as PDU hex text; a message to an account's mobile number lands in its inbox.</summary>
        Public Function send(ByVal originator As String, ByVal mobile As String, ByVal pduText As String, ByVal user As String, ByVal password As String, ByVal deliveryReport As String) As String
            Return gateway_store.send(GATEWAY, originator, mobile, pduText, user, password, deliveryReport, "", is_pdu_text(pduText), True)
        End Function

        ''' <summary>The account's inbox, "pduText~originator" records joined with "^".</summary>
        Public Function read(ByVal user As String, ByVal password As String) As String
            Return gateway_store.take_pending(GATEWAY, user, password, "inbox", "no message is pending for reading.")
        End Function

        ' PDU text is hex digits, two a byte
        Private Function is_pdu_text(ByVal text As String) As Boolean
            If text Is Nothing OrElse text.Length = 0 OrElse text.Length Mod 2 <> 0 Then Return False
            For Each c As Char In text
                If Not Uri.IsHexDigit(c) Then Return False
            Next
            Return True
        End Function

    End Class

End Namespace
