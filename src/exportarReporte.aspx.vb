Partial Class exportarReporte
    Inherits System.Web.UI.Page

End Class
