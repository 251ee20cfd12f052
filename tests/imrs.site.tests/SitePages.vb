''' <summary>What the IMRS page tests share: the served site (IMRS_URL), form fields, the administrator's sign-in and registration.</summary>
Friend Module SitePages
    Friend ReadOnly Site As String = If(Environment.GetEnvironmentVariable("IMRS_URL"), "http://127.0.0.1:8080/")

    Friend Function F(ByVal ParamArray kv() As String) As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)
        For i As Integer = 0 To kv.Length - 1 Step 2
            d(kv(i)) = kv(i + 1)
        Next
        Return d
    End Function

    Friend Sub SignIn(ByVal s As WebSession, ByVal user As String, ByVal password As String)
        s.PostBack(F(s.FieldName("UserName"), user, s.FieldName("Password"), password, s.FieldName("LoginButton"), "Log In"))
    End Sub

    Friend Function Admin() As WebSession
        Dim s As New WebSession(Site)
        s.Get("login.aspx?ReturnUrl=Service_keyword.aspx")
        SignIn(s, "system", "<SYSTEM_PASSWORD>")
        Return s
    End Function

    Friend Sub Register(ByVal s As WebSession, ByVal query As String, ByVal name As String, ByVal password As String)
        s.Get("register.aspx" & query)
        s.PostBack(F(s.FieldName("TextBox_User_Name"), name, s.FieldName("TextBox_Password"), password,
                     s.FieldName("TextBox_retype_password"), password, s.FieldName("Button_register"), "Register"))
        If Not query.Contains("mobile") Then AwaitRestart()
    End Sub

    ''' <summary>A web user saved in web.config restarts the site a second later: lets it, before the next request.</summary>
    Friend Sub AwaitRestart()
        Threading.Thread.Sleep(2500)
    End Sub
End Module
