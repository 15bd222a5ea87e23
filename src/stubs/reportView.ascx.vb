' Stand-in of the report renderer: the real viewer draws the report; this one only marks its place.
Namespace Global.samm_controles
    Public Class controles_rep_reportView
        Inherits UserControl
    End Class
End Namespace
