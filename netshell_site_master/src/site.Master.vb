Public Partial Class site
    Inherits System.Web.UI.MasterPage

End Class
