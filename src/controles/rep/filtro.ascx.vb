Namespace Global.samm_controles
    ''' <summary>Filtro de los indicadores</summary>
    Public Class controles_rep_filtro
        Inherits UserControl
    End Class
End Namespace
