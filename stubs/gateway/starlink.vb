' Stand-in for the StarLink SMS gateway server: the remote object its clients call.
Namespace service.starlink

    Public Class ServiceNeXT
        Inherits MarshalByRefObject

        Const GATEWAY As String = "starlink"

        ' the singleton lives as long as the server
        Public Overrides Function InitializeLifetimeService() As Object
            Return Nothing
        End Function

        Public Function AccountInformation(ByVal user As String, ByVal password As String) As String
            Return gateway_store.information(GATEWAY, user, password)
        End Function

        Public Function AccountReports(ByVal user As String, ByVal password As String) As String
            Return gateway_store.take_pending(GATEWAY, user, password, "report", "no report is pending for reading.")
        End Function

        ''' <summary>
        ''' text is the plain message. StarLink has no inbox to read, so every message goes to the
        ''' outbox file. The callers always pass False as the last argument; the stand-in gives it
        ''' no meaning.
        ''' </summary>
        Public Function Send(ByVal originator As String, ByVal mobile As String, ByVal text As String, ByVal user As String, ByVal password As String, ByVal deliveryReport As String, ByVal flash As String, ByVal reserved As Boolean) As String
            Return gateway_store.send(GATEWAY, originator, mobile, text, user, password, deliveryReport, flash, text IsNot Nothing AndAlso text.Length > 0, False)
        End Function

    End Class

End Namespace
