' Edits one collection record inside the tsWPF ApCabLin host, which passes in its ApCabLin through
' EstableceApCabLin and gets the entity context from ObtieneContexto. Every other member reads bd
' or apCL, so those two calls must run first. ObtieneDataContext then loads or creates the
' collection, stores it as apCL.DataContext and binds the three link grids: works, authors and
' child collections. The action handler edits those links in the shared context. Before saving,
' works of an ORDENADA collection get consecutive orders, and clicking a code cell opens the
' linked record in another tab.
Imports DevExpress.Xpf.Editors
Imports DevExpress.Xpf.Grid
Imports System.Collections.Generic
Imports bdMiroLia
Imports tsl5
Imports tsl5.Datos
Imports DevExpress.Xpf.Docking
Imports tsWPF

Partial Class ucColeccion
    Implements tsWPF.IApCabLin
    ''' <summary>
    ''' Assigned only in ObtieneContexto; every query, DeleteObject and permission lookup in this
    ''' class goes through this one context.
    ''' </summary>
    Dim bd As miroliaEntities

    ''' <summary>
    ''' Assigned by EstableceApCabLin; its DataContext holds the colecciones being edited, and the
    ''' handlers below react to its events.
    ''' </summary>
    Private WithEvents apCL As tsWPF.ApCabLin


    ''' <summary>
    ''' Cancelar and MensajesError are never set here, so this handler never blocks a save; it only
    ''' rewrites Orden values.
    ''' </summary>
    Private Sub apCL_AntesGuardar(ByVal sender As Object, ByVal e As DevExpress.Xpf.Bars.ItemClickEventArgs, ByRef Cancelar As Boolean, ByRef MensajesError As System.Collections.Hashtable) Handles apCL.AntesGuardar
        With DirectCast(Me.apCL.DataContext, colecciones)
            ' The type is matched by its Descripcion text; First throws if no enumeracion has the
            ' collection's idTipo.
            If bd.enumeraciones.First(Function(x) x.idEnumeracion = .idTipo).Descripcion = "ORDENADA" Then
                ' Sorts by the current Orden and renumbers from 1 in that order, so orders 3, 7
                ' and 10 become 1, 2 and 3. ToList takes the rows linked when saving starts; the
                ' second ToList sorts them once, before any Orden is rewritten.
                Dim obras = (From x In .obrascolecciones.ToList Order By x.Orden).ToList
                For i = 1 To obras.Count
                    obras(i - 1).Orden = i
                Next
            End If
        End With
    End Sub
    ''' <summary>
    ''' The idAccion values 1 to 3 match the actions listed in EstableceOrigenDatosAuxiliares; any
    ''' other value does nothing.
    ''' </summary>
    Private Sub apCL_EjecutarAccion(ByVal sender As Object, ByVal e As DevExpress.Xpf.Bars.ItemClickEventArgs, ByVal idAccion As Integer) Handles apCL.EjecutarAccion
        ' Each action opens its dialog with the rows already linked selected; on Accept the chosen
        ' rows not yet linked are added and the unchosen links deleted. The bar's Save stores them.
        Dim ColeccionO = CType(Me.apCL.DataContext, colecciones)
        Dim Ventana = System.Windows.Window.GetWindow(Me)
        Select Case idAccion
            Case 1
                ' Current author ids go in as a list of Integer?; after Accept, dxw.la holds the
                ' authors chosen, compared by idAutores.
                Dim dxw As New dxwAnnadirAutor(bd, ColeccionO.autorescolecciones.Select(Function(x) CType(x.idAutor, Integer?)).ToList) With {.Owner = Ventana}
                If dxw.ShowDialog() Then
                    ' ToList copies the links to remove before DeleteObject runs, so the
                    ' collection is not enumerated while it is being changed.
                    For Each ac In ColeccionO.autorescolecciones.Where(Function(x) Not dxw.la.Any(Function(a) a.idAutores = x.idAutor)).ToList
                        bd.DeleteObject(ac)
                    Next
                    For Each a In dxw.la.Where(Function(x) Not ColeccionO.autorescolecciones.Any(Function(ac) ac.idAutor = x.idAutores)).ToList
                        ColeccionO.autorescolecciones.Add(New autorescolecciones With {.autores = a})
                    Next
                End If
            Case 2
                Dim dxw As New dxwAnnadirObra(bd, ColeccionO.obrascolecciones.Select(Function(x) CType(x.idObra, Integer?)).ToList) With {.Owner = Ventana}
                If dxw.ShowDialog() Then
                    For Each oc In ColeccionO.obrascolecciones.Where(Function(x) Not dxw.lo.Any(Function(o) o.idObras = x.idObra)).ToList
                        bd.DeleteObject(oc)
                    Next
                    ' New works go last, after the highest Orden already linked.
                    Dim Orden = ColeccionO.obrascolecciones.Select(Function(x) CInt(x.Orden)).DefaultIfEmpty().Max
                    For Each o In dxw.lo.Where(Function(x) Not ColeccionO.obrascolecciones.Any(Function(oc) oc.idObra = x.idObras)).ToList
                        Orden += 1
                        ColeccionO.obrascolecciones.Add(New obrascolecciones With {.obras = o, .Orden = Orden})
                    Next
                End If
            Case 3
                ' This dialog also receives the collection's Codigo; the links compared here are
                ' the rows whose idColeccionHijo is the linked collection.
                Dim dxw As New dxwAnnadirColeccion(bd, ColeccionO.coleccionescolecciones1.Select(Function(x) CType(x.idColeccionHijo, Integer?)).ToList, ColeccionO.Codigo) With {.Owner = Ventana}
                If dxw.ShowDialog() Then
                    For Each cc In ColeccionO.coleccionescolecciones1.Where(Function(x) Not dxw.lc.Any(Function(c) c.idColeccion = x.idColeccionHijo)).ToList
                        bd.DeleteObject(cc)
                    Next
                    For Each c In dxw.lc.Where(Function(x) Not ColeccionO.coleccionescolecciones1.Any(Function(cc) cc.idColeccionHijo = x.idColeccion)).ToList
                        ColeccionO.coleccionescolecciones1.Add(New coleccionescolecciones With {.colecciones = c})
                    Next
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Opens the record behind the clicked code column in a new document of the window's grupodoc,
    ''' reusing this view's configuration, connection and session data. Any exception, such as an
    ''' empty selection or a window that is not dxwInicio, ends the handler silently.
    ''' </summary>
    Private Sub apCL_Enlazar(ByVal Celda As EditGridCellData, ByVal Defecto As Boolean) Handles apCL.Enlazar
        Try
            Select Case Celda.Column.FieldName.ToLower
                Case "obras.codigo"
                    ' The id comes from the grid's first selected row, not from the cell that was
                    ' clicked.
                    Dim id = CInt(CType(gcObras.SelectedItems(0), obrascolecciones).idObra)
                    Dim ucL = New ucObra()
                    Dim Inicio = CType(System.Windows.Window.GetWindow(Me), dxwInicio)
                    ApCabLin.AbrirUcCL(ucL, Inicio.grupodoc, Nothing, Me.apCL.dcfg, Me.apCL.dcn, 0, Me.apCL.dsc, Me.apCL.OtrosParametros, id, True, Nothing)
                Case "colecciones.codigo"
                    Dim id = CInt(CType(gcColeccion.SelectedItems(0), coleccionescolecciones).idColeccionHijo)
                    ' The child collection opens in a fresh ucColeccion, so the same editor nests
                    ' to any depth.
                    Dim ucL = New ucColeccion()
                    Dim Inicio = CType(System.Windows.Window.GetWindow(Me), dxwInicio)
                    ApCabLin.AbrirUcCL(ucL, Inicio.grupodoc, Nothing, Me.apCL.dcfg, Me.apCL.dcn, 0, Me.apCL.dsc, Me.apCL.OtrosParametros, id, True, Nothing)

                Case "autores.codigo"
                    Dim id = CInt(CType(gcAutores.SelectedItems(0), autorescolecciones).idAutor)
                    Dim ucL = New ucAutor()
                    Dim Inicio = CType(System.Windows.Window.GetWindow(Me), dxwInicio)
                    ApCabLin.AbrirUcCL(ucL, Inicio.grupodoc, Nothing, Me.apCL.dcfg, Me.apCL.dcn, 0, Me.apCL.dsc, Me.apCL.OtrosParametros, id, True, Nothing)
            End Select
        Catch ex As Exception

        End Try
    End Sub

    Public ReadOnly Property Titulo() As String Implements tsWPF.IApCabLin.Titulo
        Get
            Return "Colección"
        End Get
    End Property

    Public ReadOnly Property CampoIndice() As String Implements tsWPF.IApCabLin.CampoIndice
        Get
            ' Same key that ObtieneDataContext uses when it looks up an existing record.
            Return "idColeccion"
        End Get
    End Property

    Public ReadOnly Property NombreTablaBase() As String Implements tsWPF.IApCabLin.NombreTablaBase
        Get
            Return "colecciones"
        End Get
    End Property

    Public Sub EstableceApCabLin(ByVal ApCabLin As tsWPF.ApCabLin) Implements tsWPF.IApCabLin.EstableceApCabLin
        Me.apCL = ApCabLin
    End Sub

    Public Function ObtieneContexto(ByVal dcn As DatosConexionCliente) As System.Data.Objects.ObjectContext Implements tsWPF.IApCabLin.ObtieneContexto
        ' Only the first database of the connection is used; the context kept in bd is also
        ' returned to the host.
        Me.bd = Utilidades.NuevaConexion(dcn.BasesDatos(0))
        Return Me.bd
    End Function

    Private Sub tvObras_CellValueChanged(sender As Object, e As CellValueChangedEventArgs) Handles tvObras.CellValueChanged
    End Sub
    Public Function ObtienePermisos() As tsWPF.Permisos Implements tsWPF.IApCabLin.ObtienePermisos
        ' Permissions come from the AP.COLECCIONES entry for the session's user, read through this
        ' view's context.
        Return Comun.ObtienePermisos(Me.bd, "AP.COLECCIONES", Me.apCL.dsc.idUsuario)
    End Function


    Public Function ObtieneTituloPestaña() As String Implements tsWPF.IApCabLin.ObtieneTituloPestaña
        ' Needs ObtieneDataContext to have run first; a new collection without a Descripcion gives
        ' an empty tab title.
        Dim ColeccionO = CType(Me.apCL.DataContext, colecciones)
        Return ColeccionO.Descripcion
    End Function

    Public Sub EstableceOrigenDatosAuxiliares() Implements tsWPF.IApCabLin.EstableceOrigenDatosAuxiliares
        ' ToList loads the TIPCOL enumeraciones now, so the combo holds a fixed list and does not
        ' query again.
        Me.cbTipo.ItemsSource = bd.enumeraciones.Where(Function(X) X.gruposenumeraciones.Grupo = "TIPCOL").ToList
        Dim Acciones As New List(Of Accion)

        Acciones.Add(New Accion With {.idAccion = 1, .Descripcion = "AÑADIR/QUITAR AUTORES A LA COLECCIÓN"})
        Acciones.Add(New Accion With {.idAccion = 2, .Descripcion = "AÑADIR/QUITAR OBRAS A LA COLECCIÓN"})
        Acciones.Add(New Accion With {.idAccion = 3, .Descripcion = "AÑADIR/QUITAR COLECCIONES A LA COLECCIÓN"})

        Me.apCL.ContenedorCL.cbAcciones.ItemsSource = Acciones
        ' Preselects action 1 so the action box is never empty when the view opens.
        Me.apCL.ContenedorCL.beAcciones.EditValue = Acciones.First.idAccion

    End Sub
    Public Function ObtieneDataContext(ByVal ValorCampoIndice As Object) As Object Implements tsWPF.IApCabLin.ObtieneDataContext
        Dim ColeccionO As colecciones
        ' A new collection gets the first TIPCOL enumeracion as its type, which the ORDENADA check
        ' in the save handler later reads.
        If ValorCampoIndice Is Nothing Then
            ColeccionO = New colecciones() With {.idTipo = bd.enumeraciones.First(Function(X) X.gruposenumeraciones.Grupo = "TIPCOL").idEnumeracion}

        Else
            Dim cl = CInt(ValorCampoIndice)
            ' First throws if no collection has this id; CInt also throws if the value is not
            ' numeric.
            ColeccionO = bd.colecciones.First(Function(x) x.idColeccion = cl)
        End If
        Me.apCL.DataContext = ColeccionO
        ' The grids are bound straight to the entity's link collections, the same ones the action
        ' handler adds to and deletes from.
        Me.gcObras.ItemsSource = ColeccionO.obrascolecciones
        Me.gcAutores.ItemsSource = ColeccionO.autorescolecciones
        Me.gcColeccion.ItemsSource = ColeccionO.coleccionescolecciones1
        Return ColeccionO
    End Function

End Class
