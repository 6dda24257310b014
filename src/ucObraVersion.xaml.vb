' Edits one work version record inside the generic ApCabLin host, supplying through IApCabLin its
' table name, key field, permissions, data context, tab title and extra actions. ObtieneContexto
' sets the shared entity context bd, which the loading, saving and action members query, so it
' must run before them. ObtieneDataContext loads the version, fetches per-chapter audio states
' from the WCF service into EstadosCapitulos and binds the chapter grid, whose unbound status
' columns read those states. The host's action and save events are handled here, including a
' service call that converts chapter MP3 files to OGG.
Imports tsWPF
Imports tsl5
Imports bdMiroLia
Imports bdMiroLia.Utilidades
Imports System.Data.Objects
Imports System.Data.Objects.SqlClient
Imports DevExpress.Xpf.Bars
Imports DevExpress.Xpf.Core
Imports DevExpress.Xpf.Grid
Imports System.Windows

Partial Public Class ucObraVersion
    Implements IApCabLin
    Private bd As miroliaEntities
    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below receive the host's events; it is assigned
    ''' by EstableceApCabLin.
    ''' </summary>
    Private WithEvents apCL As ApCabLin
    Dim arrayErrores As New List(Of String)
    ''' <summary>
    ''' Optional parent work; when set, new versions created by ObtieneDataContext start linked to
    ''' it.
    ''' </summary>
    Friend idObra As Integer?
    ''' <summary>
    ''' Per-chapter MP3/OGG states from the service, filled when an existing version loads and after
    ''' the conversion action, and read by the grid's unbound columns.
    ''' </summary>
    Private EstadosCapitulos As servicioMirolia.EstadoCapitulo()

#Region "ApCabLin"
    Private Sub apCL_EjecutarAccion(sender As Object, e As DevExpress.Xpf.Bars.ItemClickEventArgs, idAccion As Integer) Handles apCL.EjecutarAccion
        Dim vers As obrasversion = DirectCast(apCL.DataContext, obrasversion)
        Select Case idAccion
            Case 1 'GENERAR MP3S A OGG
                ' The conversion runs only when Guardar returns False, the same test btDetalles
                ' uses before going on, so pending edits are stored before the service acts on the
                ' saved version.
                If Not apCL.Guardar() Then
                    Dim serv As servicioMirolia.ServiciosMiroLiaClient
                    serv = Comun.ObtieneWCFServicioMirolia(bd)
                    EstadosCapitulos = serv.ActualizaObraVersion(DirectCast(apCL.DataContext, obrasversion).idObrasVersion)
                    ' One returned state per chapter is taken as success; any other count, such as
                    ' 3 states for 5 chapters, shows the error message instead.
                    If EstadosCapitulos.Count = vers.capitulos.Count Then
                        DXMessageBox.Show("Actualizando ficheros MP3 a OGG. Esta operación puede durar unos minutos.", "Atención")
                    Else
                        DXMessageBox.Show("Puede que haya ocurrido algún error con la conversión. Consulte los Eventos de errores", "Atención")
                    End If
                    ' Flags the host to refresh and then asks it to refresh the control after the
                    ' service call.
                    apCL.Refrescar = True
                    apCL.RefrescaUC()
                End If
                Exit Select
            Case 2
                ' The URL is the CONF.URLMIROLIA long value with "Obra.aspx" appended directly,
                ' so the stored value must end with its own separator. For version 42 it ends in
                ' "Obra.aspx?o=42&c=" & ClaveSHA1("version42"). First throws if that enumeration
                ' row is absent.
                Process.Start(bd.enumeraciones.First(Function(X) X.Codigo = "CONF.URLMIROLIA").ValorAlfabeticoLargo & "Obra.aspx?o=" & vers.idObrasVersion & "&c=" & ClaveSHA1("version" & vers.idObrasVersion.ToString))

                Exit Select
        End Select
    End Sub

    Private Sub apCL_Enlazar(Celda As DevExpress.Xpf.Grid.EditGridCellData, Defecto As Boolean) Handles apCL.Enlazar
    End Sub

    Private Sub apCL_AntesGuardar(sender As Object, e As DevExpress.Xpf.Bars.ItemClickEventArgs, ByRef Cancelar As Boolean, ByRef MensajesError As System.Collections.Hashtable) Handles apCL.AntesGuardar
        Dim vers As obrasversion = DirectCast(apCL.DataContext, obrasversion)
        ' A new version is coded after its work and its number among the work's saved versions
        ' plus one: the second version of OB5 is OB5.2.
        If vers.EntityState = System.Data.EntityState.Added Then
            Dim idObraV As Integer = vers.idObra
            ' The count comes from the database, so added versions not yet saved are not included;
            ' First throws if the work id has no row.
            vers.CodigoNuevo = bd.obras.First(Function(x) x.idObras = idObraV).Codigo & "." & (bd.obrasversion.Count(Function(x) x.idObra = idObraV) + 1)
        End If
    End Sub

    Private Sub apCL_EstadoCambiado(EstadoAnterior As EstadosCablin, EstadoNuevo As EstadosCablin) Handles apCL.EstadoCambiado
    End Sub

    Public ReadOnly Property Titulo As String Implements IApCabLin.Titulo
        Get
            Return "Versión"
        End Get
    End Property

    Public ReadOnly Property CampoIndice As String Implements IApCabLin.CampoIndice
        Get
            Return "idObrasVersion"
        End Get
    End Property

    Public ReadOnly Property NombreTablaBase As String Implements IApCabLin.NombreTablaBase
        Get
            Return "obrasversion"
        End Get
    End Property

    Public Sub EstableceApCabLin(ApCabLin As ApCabLin) Implements IApCabLin.EstableceApCabLin
        Me.apCL = ApCabLin
    End Sub

    Public Function ObtieneContexto(dcn As tsl5.Datos.DatosConexionCliente) As ObjectContext Implements IApCabLin.ObtieneContexto
        ' Only the first database in the connection data is used, and the context is kept in bd
        ' for the rest of the control.
        Me.bd = NuevaConexion(dcn.BasesDatos(0))
        Return Me.bd
    End Function

    Private Sub tv_CellValueChanged(sender As Object, e As DevExpress.Xpf.Grid.CellValueChangedEventArgs) Handles tv.CellValueChanged
    End Sub

    Public Function ObtienePermisos() As tsWPF.Permisos Implements tsWPF.IApCabLin.ObtienePermisos
        ' Rights are looked up under the key AP.OBRASVERSION for the session's user.
        Return Comun.ObtienePermisos(Me.bd, "AP.OBRASVERSION", apCL.dsc.idUsuario)
    End Function

    Public Function ObtieneTituloPestaña() As String Implements tsWPF.IApCabLin.ObtieneTituloPestaña
        Dim ObraVersion As obrasversion = DirectCast(apCL.DataContext, obrasversion)
        ' The tab shows the version code, which for a new version is assigned in
        ' apCL_AntesGuardar.
        Return ObraVersion.CodigoNuevo
    End Function

#End Region

    Public Sub EstableceOrigenDatosAuxiliares() Implements tsWPF.IApCabLin.EstableceOrigenDatosAuxiliares
        ' Languages are the enumeration rows whose group is IDIOMA.
        cbIdioma.ItemsSource = bd.enumeraciones.Where(Function(enumeracion) enumeracion.gruposenumeraciones.Grupo = "IDIOMA").ToList
        Dim listaAcc As List(Of Accion) = New List(Of Accion)
        ' The idAccion values must match the cases in apCL_EjecutarAccion; the first entry becomes
        ' the default selection.
        listaAcc.Add(New Accion With {.idAccion = 1, .Descripcion = "ACTUALIZAR MP3 A OGG"})
        listaAcc.Add(New Accion With {.idAccion = 2, .Descripcion = "VER PAGINA WEB DE LA VERSIÓN"})
        apCL.ContenedorCL.cbAcciones.ItemsSource = listaAcc
        apCL.ContenedorCL.beAcciones.EditValue = listaAcc.First.idAccion
    End Sub

    Public Function ObtieneDataContext(ValorCampoIndice As Object) As Object Implements IApCabLin.ObtieneDataContext
        Dim dc As obrasversion

        ' A null key means a new record, so nothing is read from the database or the service.
        If ValorCampoIndice Is Nothing Then
            dc = New obrasversion()
            If Me.idObra.HasValue Then
                dc.idObra = Me.idObra
            End If
        Else
            Dim idObraVersion As Integer = CInt(ValorCampoIndice)
            dc = bd.obrasversion.First(Function(x) x.idObrasVersion = idObraVersion)
            Dim servicio As servicioMirolia.ServiciosMiroLiaClient
            servicio = Comun.ObtieneWCFServicioMirolia(bd)
            ' Chapter states are fetched only for existing versions.
            EstadosCapitulos = servicio.ObtieneEstadoCapitulos(dc.idObrasVersion)
        End If
        Dim ObraVer As obrasversion
        ' The grid source comes from a separate query on the same key; for a new record it is the
        ' chapter collection of another new object.
        If ValorCampoIndice Is Nothing Then
            ObraVer = New obrasversion()
        Else
            Dim idVersion As Integer = CInt(ValorCampoIndice)
            ObraVer = bd.obrasversion.Where(Function(a) a.idObrasVersion = idVersion).First()
        End If

        gcCapitulo.ItemsSource = ObraVer.capitulos
        Return dc
    End Function


    Private Sub gcCapitulo_CustomUnboundColumnData(sender As Object, e As DevExpress.Xpf.Grid.GridColumnDataEventArgs)
        If e.IsGetData Then
            Dim idCap As Integer
            ' Each row is matched to a service state by its idCapitulos value.
            idCap = CInt(e.GetListSourceFieldValue("idCapitulos"))
            ' Field names are compared in lower case, so EstadoMP3 and estadomp3 both match.
            Select Case e.Column.FieldName.ToLower
                Case "estadomp3"
                    If EstadosCapitulos.Any(Function(x) x.idCapitulo = idCap) Then
                        e.Value = EstadosCapitulos.First(Function(x) x.idCapitulo = idCap).EstadoMP3
                    Else
                        ' Chapters the service did not report get a fixed placeholder text.
                        e.Value = "Sin Información"
                    End If
                Case "estadoogg"
                    If EstadosCapitulos.Any(Function(x) x.idCapitulo = idCap) Then
                        e.Value = EstadosCapitulos.First(Function(x) x.idCapitulo = idCap).EstadoOGG
                    Else
                        e.Value = "Sin Información"
                    End If
            End Select
        End If
    End Sub

    Private Sub btDetalles_Click(sender As Object, e As RoutedEventArgs)
        ' Details open only after a save that returns False, as in the conversion action.
        If apCL.Guardar() Then Exit Sub
        ' Requires at least one selected chapter; only the first selected one is opened.
        Dim idCapEnCurso As Integer = DirectCast(gcCapitulo.SelectedItems(0), capitulos).idCapitulos
        Dim ucCap As New ucCapitulo
        ' The cast throws unless the hosting window is a dxwInicio.
        Dim vtnPadre As dxwInicio = DirectCast(Window.GetWindow(Me), dxwInicio)
        ' Opens the chapter editor in the main window's document group with this host's
        ' configuration, connection and session, keyed by the chosen chapter id.
        ApCabLin.AbrirUcCL(ucCap, vtnPadre.grupodoc, Nothing, apCL.dcfg, apCL.dcn, 0, apCL.dsc, apCL.OtrosParametros, idCapEnCurso)
    End Sub

End Class
