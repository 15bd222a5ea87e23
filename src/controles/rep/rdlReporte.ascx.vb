Imports System.IO

Namespace Global.samm_controles
    ''' <summary>
    ''' Archivo de definición (.rdl) del reporte seleccionado, guardado en App_Data/rdl/id; uno nuevo reemplaza al anterior.
    ''' </summary>
    Public Class controles_rep_rdlReporte
        Inherits UserControl

        Protected lbl_archivo As Label
        Protected ful_archivo As FileUpload
        Protected WithEvents btn_cargar As Button

        Private Function f_str_carpeta() As String
            ' The page is reached late-bound through CObj, so it must expose
            ' a_int_idRegistroSeleccionado; each record gets its own folder.
            Return Server.MapPath("~/App_Data/rdl/" & CInt(CObj(Page).a_int_idRegistroSeleccionado))
        End Function

        Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
            ' Names of the folder's .rdl files are run together with no separator; the label is
            ' empty when the folder does not exist.
            lbl_archivo.Text = If(Directory.Exists(f_str_carpeta), String.Join("", Directory.GetFiles(f_str_carpeta, "*.rdl").Select(AddressOf Path.GetFileName)), "")
            MyBase.OnPreRender(e)
        End Sub

        Protected Sub btn_cargar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_cargar.Click
            ' The extension is compared in lower case, so CARTERA.RDL is accepted too.
            If Not ful_archivo.HasFile OrElse Path.GetExtension(ful_archivo.FileName).ToLower <> ".rdl" Then Exit Sub
            ' Deleting the whole folder first leaves only the new file, which is why cartera.rdl
            ' disappears once cartera2.rdl is loaded.
            If Directory.Exists(f_str_carpeta) Then Directory.Delete(f_str_carpeta, True)
            Directory.CreateDirectory(f_str_carpeta)
            ful_archivo.SaveAs(Path.Combine(f_str_carpeta, Path.GetFileName(ful_archivo.FileName)))
        End Sub
    End Class
End Namespace
