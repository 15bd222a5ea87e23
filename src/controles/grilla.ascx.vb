Namespace Global.samm_controles
    ''' <summary>
    ''' Grilla de registros: pagina y ordena las filas que la página le da y pasa a la página la fila elegida.
    ''' </summary>
    Public Class controles_grilla
        Inherits UserControl

        ''' <summary>
        ''' WithEvents lets the Handles clauses below attach to the grid's select, paging and
        ''' sorting events.
        ''' </summary>
        Protected WithEvents grv_datos As GridView
        Protected lbl_cantidad As Label

        Public Event Ordenar As EventHandler
        Public Event Paginar As EventHandler
        '>la página la enlaza a s_seleccionarItemGrilla; lleva CommandEventArgs("seleccion", id)
        Public Event Seleccionar As EventHandler

        ''' <summary>
        ''' Kept in ViewState so the value survives postbacks of this control.
        ''' </summary>
        Public Property a_str_filtro() As String
            Get
                Return CStr(ViewState("a_str_filtro"))
            End Get
            Set(ByVal value As String)
                ViewState("a_str_filtro") = value
            End Set
        End Property

        ''' <summary>
        ''' Row position within the current page only, not within the whole table; the GridView uses
        ''' -1 for no row.
        ''' </summary>
        Public Property a_int_indiceSeleccionado() As Integer
            Get
                Return grv_datos.SelectedIndex
            End Get
            Set(ByVal value As Integer)
                grv_datos.SelectedIndex = value
            End Set
        End Property

        ''' <summary>
        ''' Id of the selected record, kept in ViewState; reads 0 when nothing was stored, and
        ''' s_mostrar treats 0 as no selection.
        ''' </summary>
        Public Property a_int_valorSeleccionado() As Integer
            Get
                Return CInt(If(ViewState("a_int_valorSeleccionado"), 0))
            End Get
            Set(ByVal value As Integer)
                ViewState("a_int_valorSeleccionado") = value
            End Set
        End Property

        Public Sub s_establecerCantidadTotalRegistros(ByVal p_int_cantidad As Integer)
            lbl_cantidad.Text = p_int_cantidad & " registros"
        End Sub

        ''' <summary>Filas que la grilla pide a la base: diez páginas</summary>
        Public Function s_obtenerNumeroRegistros() As Integer
            ' With a PageSize of 10 the page asks for 100 rows.
            Return grv_datos.PageSize * 10
        End Function

        ''' <summary>Enlaza las filas; sin p_bln_mantenerPagina vuelve a la primera página</summary>
        Public Sub s_enlazar(ByVal p_dtt_datos As DataTable, ByVal p_bln_mantenerPagina As Boolean)
            ' The table goes into ViewState so paging and sorting postbacks can rebuild the view
            ' through s_mostrar without the page querying again.
            ViewState("datos") = p_dtt_datos
            If Not p_bln_mantenerPagina Then grv_datos.PageIndex = 0
            ' Columns are rebuilt on every bind because they follow whatever columns the given
            ' table has.
            grv_datos.Columns.Clear()
            Dim l_cfd_seleccionar As New CommandField
            l_cfd_seleccionar.ShowSelectButton = True
            l_cfd_seleccionar.SelectText = "Seleccionar"
            grv_datos.Columns.Add(l_cfd_seleccionar)
            For Each l_dtc_columna As DataColumn In p_dtt_datos.Columns
                ' The id column is not displayed, but s_mostrar still reads it from each row to
                ' find the selected record.
                If l_dtc_columna.ColumnName <> "id" Then
                    Dim l_bfd_columna As New BoundField
                    l_bfd_columna.DataField = l_dtc_columna.ColumnName
                    'el título de la columna es su etiqueta en res_metadata (tabla_columna), si la tiene
                    l_bfd_columna.HeaderText = If(CStr(GetGlobalResourceObject("res_metadata", IO.Path.GetFileNameWithoutExtension(Request.Path) & "_" & l_dtc_columna.ColumnName)), l_dtc_columna.ColumnName)
                    l_bfd_columna.SortExpression = l_dtc_columna.ColumnName
                    grv_datos.Columns.Add(l_bfd_columna)
                End If
            Next
            s_mostrar()
        End Sub

        '>muestra las filas en el orden elegido y marca la del registro seleccionado
        Private Sub s_mostrar()
            Dim l_dtt_datos As DataTable = CType(ViewState("datos"), DataTable)
            ' Before the first s_enlazar there is nothing to bind.
            If l_dtt_datos Is Nothing Then Exit Sub
            Dim l_dvw_vista As New DataView(l_dtt_datos)
            Dim l_str_columna As String = CStr(Session("columna_Ordenar"))
            ' The sort column lives in Session, not in this control, so it may name a column this
            ' table lacks; the rows then keep their original order.
            If l_str_columna <> "" AndAlso l_dtt_datos.Columns.Contains(l_str_columna) Then
                ' For example the Sort becomes "categoria_codigo DESC" after the same column was
                ' clicked twice.
                l_dvw_vista.Sort = l_str_columna & If(CBool(If(ViewState("descendente"), False)), " DESC", "")
            End If
            If a_int_valorSeleccionado <> 0 Then
                ' Scanning the sorted view puts the selection where the row now appears: with
                ' PageSize 10, a match at view row 23 gives PageIndex 2 and SelectedIndex 3.
                For l_int_fila As Integer = 0 To l_dvw_vista.Count - 1
                    If CInt(l_dvw_vista(l_int_fila)("id")) = a_int_valorSeleccionado Then
                        grv_datos.PageIndex = l_int_fila \ grv_datos.PageSize
                        grv_datos.SelectedIndex = l_int_fila Mod grv_datos.PageSize
                    End If
                Next
            End If
            ' Binding the DataView rather than the table is what applies the sort.
            grv_datos.DataSource = l_dvw_vista
            grv_datos.DataBind()
        End Sub

        Protected Sub grv_datos_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles grv_datos.SelectedIndexChanged
            ' Stored before the event is raised so the page's handler can already read
            ' a_int_valorSeleccionado.
            a_int_valorSeleccionado = CInt(grv_datos.SelectedDataKey.Value)
            RaiseEvent Seleccionar(Me, New CommandEventArgs("seleccion", a_int_valorSeleccionado))
        End Sub

        Protected Sub grv_datos_PageIndexChanging(ByVal sender As Object, ByVal e As GridViewPageEventArgs) Handles grv_datos.PageIndexChanging
            grv_datos.PageIndex = e.NewPageIndex
            ' Clearing the selection matters: with a_int_valorSeleccionado still set, s_mostrar
            ' would move PageIndex back to the selected row's page.
            grv_datos.SelectedIndex = -1
            a_int_valorSeleccionado = 0
            s_mostrar()
            RaiseEvent Paginar(Me, e)
        End Sub

        Protected Sub grv_datos_Sorting(ByVal sender As Object, ByVal e As GridViewSortEventArgs) Handles grv_datos.Sorting
            'la misma columna otra vez invierte el orden
            ViewState("descendente") = CStr(Session("columna_Ordenar")) = e.SortExpression AndAlso Not CBool(If(ViewState("descendente"), False))
            Session("columna_Ordenar") = e.SortExpression
            ' Back to the first page with no selection, for the same reason as in paging: a kept
            ' selection would pull PageIndex to its row.
            grv_datos.PageIndex = 0
            grv_datos.SelectedIndex = -1
            a_int_valorSeleccionado = 0
            s_mostrar()
            RaiseEvent Ordenar(Me, e)
        End Sub
    End Class
End Namespace
