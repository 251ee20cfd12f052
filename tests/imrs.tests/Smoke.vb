Imports Xunit
Public Class Smoke
    <Fact> Public Sub Works()
        Dim s As New WebSession("http://127.0.0.1:1/")
        Assert.Equal("http://127.0.0.1:1/", s.BaseUrl)
    End Sub
End Class
