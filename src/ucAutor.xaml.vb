' Edits an author record inside an ApCabLin host. The host calls the IApCabLin members:
' ObtieneContexto creates the entity context, ObtieneDataContext loads or creates the author and
' fills the works, versions and external-link grids, and EstableceOrigenDatosAuxiliares fills the
' lookups and the action list. The host also raises events back here: EjecutarAccion runs a chosen
' action, and Enlazar opens a work or version from a grid cell. Every query goes through the bd
' field, so ObtieneContexto has to run before any member that uses it.
Imports System.Data.Objects
Imports System.Windows
Imports System.Windows.Controls
Imports bdMiroLia
Imports tsWPF

Class ucAutor

    Implements IApCabLin

    ''' <summary>
    ''' Entity context set by ObtieneContexto and reused by the lookups, permissions, data loading
    ''' and the web-page action.
    ''' </summary>
    Private bd As miroliaEntities
    Private WithEvents apCL As ApCabLin
    Private autores As List(Of autores) = New List(Of autores)

    Private Sub apCL_AntesGuardar(sender As Object, e As DevExpress.Xpf.Bars.ItemClickEventArgs, ByRef Cancelar As Boolean, ByRef MensajesError As System.Collections.Hashtable) Handles apCL.AntesGuardar

    End Sub

    ''' <summary>
    ''' The action ids match the list built in EstableceOrigenDatosAuxiliares: 1 adds a new work for
    ''' this author, and 2 opens the author's web page.
    ''' </summary>
    Private Sub apCL_EjecutarAccion(sender As Object, e As DevExpress.Xpf.Bars.ItemClickEventArgs, idAccion As Integer) Handles apCL.EjecutarAccion
        Dim idautor As Integer
        idautor = CType(DataContext, autores).idAutores
        'Comprobamos si tiene cambios
        Select Case idAccion
            Case 1 'Añadir nueva obra
                ' If the host's update stamp differs from the author's Fecha, the record counts as
                ' changed and is saved first; the result of Guardar is ignored because the next
                ' check decides what happens.
                If apCL.dcfg.FechaHoraActualizacion <> CType(DataContext, autores).Fecha Then
                    If Not apCL.Guardar(Nothing, Nothing, False, False) Then
                    End If
                End If
                ' The new work opens only once the stamps match, meaning after a successful save;
                ' otherwise the action does nothing.
                If apCL.dcfg.FechaHoraActualizacion = CType(DataContext, autores).Fecha Then
                    Dim ucO As ucObra = New ucObra
                    ucO.idAutor = CType(DataContext, autores).idAutores
                    Dim dxV = Window.GetWindow(Me)
                    ' The window is cast to dxwInicio to reach its document group. Nothing is
                    ' passed where Enlazar passes a record id.
                    ApCabLin.AbrirUcCL(ucO, CType(dxV, dxwInicio).grupodoc, Nothing, apCL.dcfg, apCL.dcn, 0, apCL.dsc, apCL.OtrosParametros, Nothing, True, Nothing)
                    Exit Sub
                End If
            Case 2 'Vista web
                Dim url As String()
                ' The URL is five pieces joined: the base URL from the CONF.URLMIROLIA
                ' enumeration, the page, the author id and a SHA1 of "autor" plus the id. For
                ' author 7 this gives base + "Autor.aspx?a=7&c=" + hash of "autor7". First throws
                ' if that enumeration row is missing.
                url = New String(4) {}
                url(0) = bd.enumeraciones.First(Function(X) X.Codigo = "CONF.URLMIROLIA").ValorAlfabeticoLargo
                url(1) = "Autor.aspx?a="
                url(2) = CStr(idautor)
                url(3) = "&c="
                url(4) = Utilidades.ClaveSHA1("autor" & idautor.ToString)
                Process.Start(String.Concat(url))
        End Select
    End Sub

    ''' <summary>
    ''' The codigo column opens the selected work and the codigonuevo column opens the selected
    ''' version; any error, such as no selected row, only goes to debug output.
    ''' </summary>
    Private Sub apCL_Enlazar(Celda As DevExpress.Xpf.Grid.EditGridCellData, Defecto As Boolean) Handles apCL.Enlazar
        Try
            Select Case Celda.Column.FieldName.ToLower
                Case "codigo"
                    ' Takes the grid's first selected item, not necessarily the row of the clicked
                    ' cell.
                    Dim idObraV As Integer = CType(gcObras.SelectedItems(0), obras).idObras
                    Dim uc As ucObra = New ucObra
                    Dim dxV = Window.GetWindow(Me)
                    ApCabLin.AbrirUcCL(uc, CType(dxV, dxwInicio).grupodoc, Nothing, apCL.dcfg, apCL.dcn, 0, apCL.dsc, apCL.OtrosParametros, idObraV, True, Nothing)
                Case "codigonuevo"
                    Dim idObraV As Integer = CType(gcVersiones.SelectedItems(0), obrasversion).idObrasVersion
                    Dim ucV As ucObraVersion = New ucObraVersion
                    Dim dxV = Window.GetWindow(Me)
                    ApCabLin.AbrirUcCL(ucV, CType(dxV, dxwInicio).grupodoc, Nothing, apCL.dcfg, apCL.dcn, 0, apCL.dsc, apCL.OtrosParametros, idObraV, True, Nothing)
            End Select
        Catch ex As Exception
            Debug.Write(ex.Message)
        End Try
    End Sub
    Private Sub apCL_EstadoCambiado(EstadoAnterior As EstadosCablin, EstadoNuevo As EstadosCablin) Handles apCL.EstadoCambiado
    End Sub
    Public ReadOnly Property Titulo As String Implements IApCabLin.Titulo
        Get
            Return "Autor"
        End Get
    End Property
    Public ReadOnly Property CampoIndice As String Implements IApCabLin.CampoIndice
        Get
            Return "idAutores"
        End Get
    End Property
    Public ReadOnly Property NombreTablaBase As String Implements IApCabLin.NombreTablaBase
        Get
            Return "autores"
        End Get
    End Property

    Public Sub EstableceApCabLin(ApCabLin As ApCabLin) Implements IApCabLin.EstableceApCabLin
        Me.apCL = ApCabLin

    End Sub

    Public Function ObtieneContexto(dcn As tsl5.Datos.DatosConexionCliente) As ObjectContext Implements IApCabLin.ObtieneContexto
        bd = Utilidades.NuevaConexion(dcn.BasesDatos(0))
        Return bd
    End Function

    Private Sub tvObras_CellValueChanged(sender As Object, e As DevExpress.Xpf.Grid.CellValueChangedEventArgs) Handles tvObras.CellValueChanged

    End Sub

    Public Function ObtienePermisos() As tsWPF.Permisos Implements IApCabLin.ObtienePermisos
        ' Permissions are looked up under the key AP.AUTORES for the current user.
        Return Comun.ObtienePermisos(bd, "AP.AUTORES", apCL.dsc.idUsuario)
    End Function

    Public Function ObtieneTituloPestaña() As String Implements IApCabLin.ObtieneTituloPestaña
        Dim a As autores = CType(apCL.DataContext, autores)
        ' The tab title is the name and surname joined by one space.
        Return a.Nombre & " " & a.Apellidos
    End Function

    ''' <summary>Carga los orígenes de datos de los LookUp y las listasDe
    '''             que se encuentran en la pestaña del usercontrol
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Sub EstableceOrigenDatosAuxiliares() Implements IApCabLin.EstableceOrigenDatosAuxiliares
        ' Each lookup keeps the enumerations whose group name matches.
        With Me.bd.enumeraciones
            cbSexo.ItemsSource = .Where(Function(enumeracion) enumeracion.gruposenumeraciones.Grupo = "SEXO").ToList
            cbNacionalidad.ItemsSource = .Where(Function(enumeracion) enumeracion.gruposenumeraciones.Grupo = "NACIONALIDAD").ToList
        End With

        Dim Acciones As List(Of Accion)


        Acciones = New List(Of Accion)
        Acciones.Add(New Accion With {.idAccion = 1, .Descripcion = "AÑADIR NUEVA OBRA"})
        Acciones.Add(New Accion With {.idAccion = 2, .Descripcion = "VER PÁGINA WEB DEL AUTOR"})
        apCL.ContenedorCL.cbAcciones.ItemsSource = Acciones
        ' The first action is preselected.
        apCL.ContenedorCL.beAcciones.EditValue = Acciones.First.idAccion
    End Sub


    Public Function ObtieneDataContext(ValorCampoIndice As Object) As Object Implements IApCabLin.ObtieneDataContext
        Dim dc As autores
        ' Nothing means a new author; in that case the versions grid keeps its previous source.
        If ValorCampoIndice Is Nothing Then
            dc = New autores
        Else
            Dim ID As Integer = CType(ValorCampoIndice, Integer)

            ' First throws if no author has this id.
            dc =
                (From a As autores In bd.autores
                 Where a.idAutores = ID).First

            ' Lists the versions of all of this author's works, ordered by title.
            gcVersiones.ItemsSource = (From x As obrasversion In bd.obrasversion
                                       Where x.obras.idAutor = ID
                                       Order By x.Titulo).ToList
        End If

        ' The works and external-link grids bind to the author's own related collections.
        gcObras.ItemsSource = dc.obras
        gcEnlacesExternos.ItemsSource = dc.enlacesexternosautores


        Return dc

    End Function

End Class
