Namespace Global.controles
    ''' <summary>Botón de imagen de la barra de botones de los formularios</summary>
    Public Class BotonImagen
        Inherits ImageButton
    End Class
End Namespace
