Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Un navegador sobre el sitio en marcha (puerto SAMM_PORT): ingresa por el stand-in, abre páginas y
''' envía el formulario con sus campos ocultos y de texto, como lo hace un navegador.
''' </summary>
Public Class Navegador
    Public Shared ReadOnly Sitio As String = "http://127.0.0.1:" & If(Environment.GetEnvironmentVariable("SAMM_PORT"), "8080") & "/"
    Public Const Grilla As String = "ctl00$cph_grilla$griPrincipal$grv_datos"
    Public Const Botones As String = "ctl00$cph_botones$"
    Public Const Popup As String = "ctl00$cph_barra$popupInterno$"

    Private ReadOnly m_cliente As HttpClient
    Public Url As String
    '>el HTML tal como llega, y decodificado para buscar textos
    Public Html As String
    Public Texto As String

    Public Sub New(ByVal pagina As String, Optional ByVal usuario As String = "1")
        m_cliente = New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer}) With {.Timeout = TimeSpan.FromMinutes(5)}
        Abrir(pagina)
        Enviar("ddl_usuario", usuario, "btn_ingresar", "Ingresar")
    End Sub

    Public Sub Abrir(ByVal ruta As String)
        Leer(m_cliente.GetAsync(Sitio & ruta).Result)
    End Sub

    ''' <summary>Envía el formulario con los pares nombre, valor dados</summary>
    Public Sub Enviar(ByVal ParamArray campos() As String)
        Leer(m_cliente.PostAsync(Url, New FormUrlEncodedContent(f_campos(campos))).Result)
    End Sub

    Public Sub Clic(ByVal boton As String, ByVal ParamArray campos() As String)
        Enviar(campos.Concat({boton & ".x", "1", boton & ".y", "1"}).ToArray)
    End Sub

    Public Sub Evento(ByVal control As String, ByVal argumento As String)
        Enviar("__EVENTTARGET", control, "__EVENTARGUMENT", argumento)
    End Sub

    ''' <summary>Elige en la grilla la fila que muestra el texto</summary>
    Public Sub Seleccionar(ByVal fila As String)
        Dim l_mat As Match = Regex.Match(Texto, "Select\$(\d+)'\)"">Seleccionar</a></td><td>" & Regex.Escape(fila) & "<")
        Assert.True(l_mat.Success, fila & " no está en la grilla")
        Evento(Grilla, "Select$" & l_mat.Groups(1).Value)
    End Sub

    Public Sub Subir(ByVal campoArchivo As String, ByVal nombre As String, ByVal contenido As String, ByVal ParamArray campos() As String)
        Dim l_contenido As New MultipartFormDataContent
        For Each l_par In f_campos(campos)
            l_contenido.Add(New StringContent(l_par.Value), l_par.Key)
        Next
        l_contenido.Add(New ByteArrayContent(Text.Encoding.UTF8.GetBytes(contenido)), campoArchivo, nombre)
        Leer(m_cliente.PostAsync(Url, l_contenido).Result)
    End Sub

    ''' <summary>Valor del cuadro de texto cuyo nombre termina en el dado</summary>
    Public Function Valor(ByVal campo As String) As String
        Return f_entradas("text").FirstOrDefault(Function(p) p.Key.EndsWith(campo)).Value
    End Function

    ''' <summary>Etiqueta del elemento con ese id, o Nothing si la página no lo tiene</summary>
    Public Function Elemento(ByVal id As String) As String
        Dim l_mat As Match = Regex.Match(Html, "<[^>]*id=""[^""]*" & Regex.Escape(id) & """[^>]*>")
        Return If(l_mat.Success, WebUtility.HtmlDecode(l_mat.Value), Nothing)
    End Function

    Public Function Habilitado(ByVal boton As String) As Boolean
        Return Not Elemento(boton).Contains("aspNetDisabled")
    End Function

    '>campos ocultos y de texto de la página, y encima los dados
    Private Function f_campos(ByVal campos() As String) As Dictionary(Of String, String)
        Dim l_campos As New Dictionary(Of String, String)
        For Each l_par In f_entradas("hidden").Concat(f_entradas("text"))
            l_campos(l_par.Key) = l_par.Value
        Next
        For l_int_i As Integer = 0 To campos.Length - 1 Step 2
            l_campos(campos(l_int_i)) = campos(l_int_i + 1)
        Next
        Return l_campos
    End Function

    Private Function f_entradas(ByVal tipo As String) As IEnumerable(Of KeyValuePair(Of String, String))
        Return From l_mat As Match In Regex.Matches(Html, "<input[^>]*type=""" & tipo & """[^>]*>")
               Let l_nombre = Regex.Match(l_mat.Value, "name=""([^""]+)""").Groups(1).Value
               Let l_valor = Regex.Match(l_mat.Value, "value=""([^""]*)""").Groups(1).Value
               Where l_nombre <> ""
               Select New KeyValuePair(Of String, String)(l_nombre, WebUtility.HtmlDecode(l_valor))
    End Function

    Private Sub Leer(ByVal respuesta As HttpResponseMessage)
        Html = respuesta.Content.ReadAsStringAsync.Result
        Assert.True(respuesta.IsSuccessStatusCode, Html)
        Url = respuesta.RequestMessage.RequestUri.ToString
        Texto = WebUtility.HtmlDecode(Html)
    End Sub
End Class
