' Writes the server's current long date and time into a label whenever the master page loads.
Partial Class site
    Inherits System.Web.UI.MasterPage

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Now is read twice, so the date and time parts come from separate clock readings.
        Label_Time_Date.Text = Now.ToLongDateString & ", " & Now.ToLongTimeString
    End Sub

End Class
