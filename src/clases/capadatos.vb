Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.capadatos

    ''' <summary>Tipos de registro de la interfaz (gui_funcionalidad.id_tipofuncionalidad)</summary>
    Public Class GUI
        Public Enum enu_gui_tipoRegistro
            Tab = 1
            TabForm = 3
        End Enum
    End Class

End Namespace

Namespace Global.capadatos.samm_datos

    ''' <summary>
    ''' Acceso a la base SQLite de App_Data; la base se crea desde samm.sql la primera vez.
    ''' </summary>
    Public Class conexion
        Private Shared ReadOnly m_obj_bloqueo As New Object

        Public Shared Function f_con_abrir() As SqliteConnection
            Dim l_str_base As String = HttpRuntime.AppDomainAppPath & "App_Data/samm.db"
            SyncLock m_obj_bloqueo
                Dim l_bln_nueva As Boolean = Not IO.File.Exists(l_str_base)
                Dim l_con As New SqliteConnection("Data Source=" & l_str_base & ";Version=3")
                l_con.Open()
                If l_bln_nueva Then
                    Using l_cmd As New SqliteCommand(IO.File.ReadAllText(HttpRuntime.AppDomainAppPath & "App_Data/samm.sql"), l_con)
                        l_cmd.ExecuteNonQuery()
                    End Using
                End If
                Return l_con
            End SyncLock
        End Function

        ''' <summary>Ejecuta una consulta; los parámetros van como @p0, @p1...</summary>
        Public Shared Function f_dtt_consultar(ByVal p_str_sql As String, ByVal ParamArray p_obj_parametros() As Object) As DataTable
            Dim l_dtt As New DataTable("datos")
            Using l_con As SqliteConnection = f_con_abrir(), l_cmd As SqliteCommand = f_cmd_crear(l_con, p_str_sql, p_obj_parametros)
                l_dtt.Load(l_cmd.ExecuteReader())
            End Using
            Return l_dtt
        End Function

        Public Shared Function f_obj_ejecutar(ByVal p_str_sql As String, ByVal ParamArray p_obj_parametros() As Object) As Object
            Using l_con As SqliteConnection = f_con_abrir(), l_cmd As SqliteCommand = f_cmd_crear(l_con, p_str_sql, p_obj_parametros)
                Return l_cmd.ExecuteScalar()
            End Using
        End Function

        Private Shared Function f_cmd_crear(ByVal p_con As SqliteConnection, ByVal p_str_sql As String, ByVal p_obj_parametros() As Object) As SqliteCommand
            Dim l_cmd As New SqliteCommand(p_str_sql, p_con)
            For l_int_i As Integer = 0 To p_obj_parametros.Length - 1
                l_cmd.Parameters.AddWithValue("@p" & l_int_i, p_obj_parametros(l_int_i))
            Next
            Return l_cmd
        End Function

        ''' <summary>
        ''' Lista los registros de una tabla. Filtro, orden y columnas llegan como SQL; un "top N" al
        ''' inicio de las columnas limita las filas y la empresa va como parámetro.
        ''' </summary>
        Public Shared Function f_dtt_listar(ByVal p_str_tabla As String, ByVal p_str_filtro As String, ByVal p_str_orden As String,
                                            ByVal p_str_columnas As String, ByVal p_str_empresa As String, ByVal p_bln_soloActivos As Boolean) As DataTable
            Dim l_str_limite As String = ""
            Dim l_mat_top As Match = Regex.Match(p_str_columnas, "^\s*top\s+(\d+)\s+", RegexOptions.IgnoreCase)
            If l_mat_top.Success Then
                l_str_limite = " limit " & l_mat_top.Groups(1).Value
                p_str_columnas = p_str_columnas.Substring(l_mat_top.Length)
            End If
            Dim l_str_sql As String = "select " & If(p_str_columnas.Trim = "", "*", p_str_columnas) & " from " & p_str_tabla & " where 1=1"
            If p_bln_soloActivos Then l_str_sql &= " and active=1"
            If p_str_filtro <> "" Then l_str_sql &= " and (" & p_str_filtro & ")"
            If p_str_empresa <> "" Then l_str_sql &= " and id_empresa=@p0"
            If p_str_orden.Trim <> "" Then l_str_sql &= " order by " & p_str_orden
            Return f_dtt_consultar(l_str_sql & l_str_limite, If(p_str_empresa = "", New Object() {}, New Object() {p_str_empresa}))
        End Function
    End Class

    ''' <summary>Funcionalidades de la interfaz: formularios (TabForm) y sus secciones (Tab)</summary>
    Public Class gui_funcionalidad
        Public Shared Function f_dttgui_funcionalidades(ByVal p_str_filtro As String, Optional ByVal p_str_orden As String = "",
                                                        Optional ByVal p_str_columnas As String = "", Optional ByVal p_str_empresa As String = "") As DataTable
            Return conexion.f_dtt_listar("gui_funcionalidad", p_str_filtro, p_str_orden, p_str_columnas, p_str_empresa, False)
        End Function
    End Class

    ''' <summary>
    ''' Registro de una tabla del módulo de reportes: nombre, código, empresa y auditoría.
    ''' </summary>
    Public MustInherit Class rep_registro
        Public ReadOnly a_str_tabla As String
        '>columna del nombre; la del código es la misma con "_codigo"
        Public ReadOnly a_str_campo As String
        Private ReadOnly m_int_idUsuario As Integer
        Public a_int_id As Integer
        Public a_bol_active As Boolean = True
        Public a_str_uid As String
        Public a_str_nombre As String = ""
        Public a_str_codigo As String = ""
        '>empresa del registro nuevo; vacía en las tablas que no son multiempresa
        Public a_str_empresa As String = ""

        Protected Sub New(ByVal p_str_tabla As String, ByVal p_int_id As Integer, ByVal p_int_idUsuario As Integer)
            a_str_tabla = p_str_tabla
            a_str_campo = p_str_tabla.Substring(4)
            m_int_idUsuario = p_int_idUsuario
            If p_int_id = 0 Then Exit Sub
            Dim l_dtt As DataTable = conexion.f_dtt_consultar("select * from " & a_str_tabla & " where id=@p0 and active=1", p_int_id)
            If l_dtt.Rows.Count = 0 Then Exit Sub
            With l_dtt.Rows(0)
                a_int_id = p_int_id
                a_bol_active = CInt(.Item("active")) = 1
                a_str_uid = CStr(.Item("uid"))
                a_str_nombre = CStr(.Item(a_str_campo))
                a_str_codigo = CStr(.Item(a_str_campo & "_codigo"))
            End With
        End Sub

        ''' <summary>Activa o desactiva (borrado lógico) el registro; devuelve "" o el error</summary>
        Public Function f_strActivar(Optional ByVal p_obj_transaccion As IDbTransaction = Nothing) As String
            Try
                conexion.f_obj_ejecutar("update " & a_str_tabla & " set active=@p0, fechaModificacion=@p1, id_usuarioModificacion=@p2 where id=@p3",
                                        If(a_bol_active, 1, 0), Now.ToString("yyyy-MM-dd HH:mm:ss.fff"), m_int_idUsuario, a_int_id)
                Return ""
            Catch ex As Exception
                Return ex.Message
            End Try
        End Function

        ''' <summary>Inserta el registro (id 0) o lo actualiza; devuelve "" o el error</summary>
        Public Function f_str_guardar() As String
            Dim l_str_fecha As String = Now.ToString("yyyy-MM-dd HH:mm:ss.fff")
            Try
                If a_int_id = 0 Then
                    a_str_uid = Guid.NewGuid.ToString
                    a_int_id = CInt(conexion.f_obj_ejecutar("insert into " & a_str_tabla & " (uid, " & a_str_campo & ", " & a_str_campo & "_codigo, active, fechaCreacion, fechaModificacion, id_usuarioCreacion, id_usuarioModificacion" &
                                                            If(a_str_empresa = "", "", ", id_empresa") & ") values (@p0, @p1, @p2, 1, @p3, @p3, @p4, @p4" &
                                                            If(a_str_empresa = "", "", ", @p5") & "); select last_insert_rowid()",
                                                            a_str_uid, a_str_nombre, a_str_codigo, l_str_fecha, m_int_idUsuario, a_str_empresa))
                Else
                    conexion.f_obj_ejecutar("update " & a_str_tabla & " set " & a_str_campo & "=@p0, " & a_str_campo & "_codigo=@p1, fechaModificacion=@p2, id_usuarioModificacion=@p3 where id=@p4",
                                            a_str_nombre, a_str_codigo, l_str_fecha, m_int_idUsuario, a_int_id)
                End If
                Return ""
            Catch ex As Exception
                Return ex.Message
            End Try
        End Function
    End Class

    Public Class rep_categoria
        Inherits rep_registro
        Public Sub New(ByVal p_int_idUsuario As Integer)
            Me.New(0, p_int_idUsuario)
        End Sub
        Public Sub New(ByVal p_int_id As Integer, ByVal p_int_idUsuario As Integer)
            MyBase.New("rep_categoria", p_int_id, p_int_idUsuario)
        End Sub
        Public ReadOnly Property a_str_categoria() As String
            Get
                Return a_str_nombre
            End Get
        End Property
        Public ReadOnly Property a_str_categoria_codigo() As String
            Get
                Return a_str_codigo
            End Get
        End Property
        Public Shared Function f_dttrep_categorias(ByVal p_str_filtro As String, ByVal p_str_orden As String, ByVal p_str_columnas As String, ByVal p_str_empresa As String) As DataTable
            Return conexion.f_dtt_listar("rep_categoria", p_str_filtro, p_str_orden, p_str_columnas, p_str_empresa, True)
        End Function
    End Class

    Public Class rep_reporte
        Inherits rep_registro
        Public Sub New(ByVal p_int_idUsuario As Integer)
            Me.New(0, p_int_idUsuario)
        End Sub
        Public Sub New(ByVal p_int_id As Integer, ByVal p_int_idUsuario As Integer)
            MyBase.New("rep_reporte", p_int_id, p_int_idUsuario)
        End Sub
        Public ReadOnly Property a_str_reporte() As String
            Get
                Return a_str_nombre
            End Get
        End Property
        Public ReadOnly Property a_str_reporte_codigo() As String
            Get
                Return a_str_codigo
            End Get
        End Property
        Public Shared Function f_dttrep_reportes(ByVal p_str_filtro As String, ByVal p_str_orden As String, ByVal p_str_columnas As String, ByVal p_str_empresa As String) As DataTable
            Return conexion.f_dtt_listar("rep_reporte", p_str_filtro, p_str_orden, p_str_columnas, p_str_empresa, True)
        End Function
    End Class

    Public Class rep_campoReporte
        Inherits rep_registro
        Public Sub New(ByVal p_int_idUsuario As Integer)
            Me.New(0, p_int_idUsuario)
        End Sub
        Public Sub New(ByVal p_int_id As Integer, ByVal p_int_idUsuario As Integer)
            MyBase.New("rep_campoReporte", p_int_id, p_int_idUsuario)
        End Sub
        Public ReadOnly Property a_str_campoReporte() As String
            Get
                Return a_str_nombre
            End Get
        End Property
        Public ReadOnly Property a_str_campoReporte_codigo() As String
            Get
                Return a_str_codigo
            End Get
        End Property
        Public Shared Function f_dttrep_campoReportes(ByVal p_str_filtro As String, ByVal p_str_orden As String, ByVal p_str_columnas As String, ByVal p_str_empresa As String) As DataTable
            Return conexion.f_dtt_listar("rep_campoReporte", p_str_filtro, p_str_orden, p_str_columnas, p_str_empresa, True)
        End Function
    End Class

    Public Class rep_opcionReporte
        Inherits rep_registro
        Public Sub New(ByVal p_int_idUsuario As Integer)
            Me.New(0, p_int_idUsuario)
        End Sub
        Public Sub New(ByVal p_int_id As Integer, ByVal p_int_idUsuario As Integer)
            MyBase.New("rep_opcionReporte", p_int_id, p_int_idUsuario)
        End Sub
        Public ReadOnly Property a_str_opcionReporte() As String
            Get
                Return a_str_nombre
            End Get
        End Property
        Public ReadOnly Property a_str_opcionReporte_codigo() As String
            Get
                Return a_str_codigo
            End Get
        End Property
        Public Shared Function f_dttrep_opcionReportes(ByVal p_str_filtro As String, ByVal p_str_orden As String, ByVal p_str_columnas As String, ByVal p_str_empresa As String) As DataTable
            Return conexion.f_dtt_listar("rep_opcionReporte", p_str_filtro, p_str_orden, p_str_columnas, p_str_empresa, True)
        End Function
    End Class

End Namespace
