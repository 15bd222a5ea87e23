Imports System.IO

Namespace Global.samm_controles
    ''' <summary>
    ''' Archivos adjuntos al registro seleccionado de la página, guardados en App_Data/archivos/tabla/id.
    ''' </summary>
    Public Class controles_rep_archivos
        Inherits UserControl

        Protected bul_archivos As BulletedList
        Protected ful_archivo As FileUpload
        Protected WithEvents btn_adjuntar As Button

        '>carpeta del registro: la tabla del nombre de la página y el registro que la página tiene seleccionado
        Private Function f_str_carpeta() As String
            Return Server.MapPath("~/App_Data/archivos/" & Path.GetFileNameWithoutExtension(Request.Path) & "/" & CInt(CObj(Page).a_int_idRegistroSeleccionado))
        End Function

        Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
            bul_archivos.Items.Clear()
            If Directory.Exists(f_str_carpeta) Then
                For Each l_str_archivo As String In Directory.GetFiles(f_str_carpeta)
                    bul_archivos.Items.Add(Path.GetFileName(l_str_archivo))
                Next
            End If
            MyBase.OnPreRender(e)
        End Sub

        Protected Sub btn_adjuntar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_adjuntar.Click
            If Not ful_archivo.HasFile Then Exit Sub
            Directory.CreateDirectory(f_str_carpeta)
            ful_archivo.SaveAs(Path.Combine(f_str_carpeta, Path.GetFileName(ful_archivo.FileName)))
        End Sub
    End Class
End Namespace
