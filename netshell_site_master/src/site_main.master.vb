' On each load, enables Menu4 only when isAdministrator returns True and disables it otherwise.
Public Partial Class main
    Inherits System.Web.UI.MasterPage


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Both branches set Enabled explicitly, so every request decides the menu's state afresh.
        If Not netshell_manager.module_global.isAdministrator() Then
            Menu4.Enabled = False
        Else
            Menu4.Enabled = True
        End If
    End Sub
End Class
