' Edits one work (obras) inside the ApCabLin header/lines framework. ApCabLin hands itself over
' through EstableceApCabLin and gets the entity context from ObtieneContexto. It then calls
' ObtieneDataContext to load or create the work and bind its version, genre and collection grids.
' The shared context bd must exist before lookups, permissions or loading run, so ObtieneContexto
' has to be called first. Before a save, the work's folder on the remote service is created for a
' new work or renamed when its code changes, the path being author code, backslash, work code.
Imports bdMiroLia
Imports System.Data.Entity
Imports System.Data.Objects
Imports System.Data.Objects.DataClasses
Imports System.Data.Common
Imports System.Data.Entity.Validation
Imports System.Windows
Imports DevExpress.Xpf.Bars
Imports tsWPF


Public Class ucObra
    Implements IApCabLin



#Region "Declaraciones"
    ''' <summary>
    ''' Context created by ObtieneContexto; every query and the original-value lookup in
    ''' AntesGuardar go through it, so the work must be tracked by this same context.
    ''' </summary>
    Private bd As miroliaEntities
    Private WithEvents apCL As ApCabLin
    ''' <summary>
    ''' When set, a work created with no index value is preassigned to this author.
    ''' </summary>
    Friend idAutor As Int32?
    Friend idGeneros As Int32?
#End Region

#Region "Gestión ApCabLin"
    ''' <summary>
    ''' Runs before ApCabLin saves; it never sets Cancelar or MensajesError, and deletions do
    ''' nothing to the folder.
    ''' </summary>
    Private Sub apCL_AntesGuardar(sender As Object, e As ItemClickEventArgs, ByRef Cancelar As Boolean, ByRef MensajesError As System.Collections.Hashtable) Handles apCL.AntesGuardar
        Dim obra As obras = apCL.DataContext
        Dim codigoAnterior As String
        Dim valoresOriginales As DbDataRecord
        Dim servicio, servicioNuevo As servicioMirolia.ServiciosMiroLiaClient

        Select Case obra.EntityState
            Case System.Data.EntityState.Modified
                ' Si ha cambiado el código de la obra hay que cambiar el directorio de la obra
                valoresOriginales = bd.ObjectStateManager.GetObjectStateEntry(obra).OriginalValues
                ' Compares the code as loaded with the current one, e.g. original A01 and current
                ' A02 moves folder autorCodigo\A01 to autorCodigo\A02.
                codigoAnterior = valoresOriginales.GetString(valoresOriginales.GetOrdinal("Codigo"))
                If codigoAnterior <> obra.Codigo Then
                    servicio = Comun.ObtieneWCFServicioMirolia(bd)
                    servicio.ActualizaDirectorio(obra.autores.Codigo & "\" & codigoAnterior, obra.autores.Codigo & "\" & obra.Codigo)
                End If
            Case System.Data.EntityState.Added
                servicioNuevo = Comun.ObtieneWCFServicioMirolia(bd)
                ' A new work needs obra.autores set, otherwise building the path throws a
                ' NullReferenceException.
                servicioNuevo.GeneraDirectorio(obra.autores.Codigo & "\" & obra.Codigo)
            Case System.Data.EntityState.Deleted

        End Select
    End Sub


    Private Sub apCL_EjecutarAccion(sender As Object, e As ItemClickEventArgs, idAccion As Integer) Handles apCL.EjecutarAccion
        Select Case idAccion
            Case 1 ' Añadir versión. Guarda primero si procede
                ' The version editor opens only when Guardar returns False.
                If Not apCL.Guardar(Nothing, Nothing, False, False) Then
                    Dim ucObraVersion As New ucObraVersion
                    ' The id is read after the save, so a new work passes the id it has just been given.
                    Dim idObra As Integer = DirectCast(Me.DataContext, obras).idObras
                    ucObraVersion.idObra = idObra
                    Dim vt As dxwInicio = Window.GetWindow(Me)
                    ' Passes Nothing as the index value, unlike Enlazar which passes a version id,
                    ' so the editor is tied to this work only through idObra.
                    ApCabLin.AbrirUcCL(ucObraVersion, vt.grupodoc, Nothing, apCL.dcfg, apCL.dcn, 0, apCL.dsc, apCL.OtrosParametros, Nothing, True, Nothing)
                End If
        End Select
    End Sub

    Private Sub apCL_Enlazar(Celda As DevExpress.Xpf.Grid.EditGridCellData, Defecto As Boolean) Handles apCL.Enlazar
        Dim vt As dxwInicio
        Dim idObraVersion As Integer
        Dim ucObraVersion As ucObraVersion
        Try
            Select Case Celda.Column.FieldName.ToLower
                Case "codigonuevo"
                    ' Uses the first selected row; with no selection the index throws and the
                    ' empty Catch swallows it, so nothing opens.
                    idObraVersion = CType(gcVersiones.SelectedItems(0), obrasversion).idObrasVersion
                    ucObraVersion = New ucObraVersion
                    vt = Window.GetWindow(Me)
                    ApCabLin.AbrirUcCL(ucObraVersion, vt.grupodoc, Nothing, apCL.dcfg, apCL.dcn, 0, apCL.dsc, apCL.OtrosParametros, idObraVersion, True, Nothing)
            End Select
        Catch ex As Exception
        End Try
    End Sub

    Private Sub apCL_EstadoCambiado(EstadoAnterior As EstadosCablin, EstadoNuevo As EstadosCablin) Handles apCL.EstadoCambiado
        Select Case EstadoNuevo
            Case EstadosCablin.Editando

        End Select
    End Sub
#End Region

#Region "Implementación IApCabLin"
    ReadOnly Property Titulo As String Implements IApCabLin.Titulo
        Get
            Return "Obra"
        End Get
    End Property

    ReadOnly Property CampoIndice As String Implements IApCabLin.CampoIndice
        Get
            Return "idObras"
        End Get
    End Property

    ReadOnly Property NombreTablaBase As String Implements IApCabLin.NombreTablaBase
        Get
            Return "obras"
        End Get
    End Property

    Public Sub EstableceApCabLin(ApCabLin As ApCabLin) Implements IApCabLin.EstableceApCabLin
        Me.apCL = ApCabLin
    End Sub

    Public Function ObtieneContexto(dcn As tsl5.Datos.DatosConexionCliente) As System.Data.Objects.ObjectContext Implements IApCabLin.ObtieneContexto
        ' Replaces bd on each call, using only the first database of the connection.
        bd = Utilidades.NuevaConexion(dcn.BasesDatos(0))
        Return bd
    End Function

    Private Sub tvVersiones_CellValueChanged(sender As Object, e As DevExpress.Xpf.Grid.CellValueChangedEventArgs) Handles tvVersiones.CellValueChanged

    End Sub

    Public Function ObtienePermisos() As tsWPF.Permisos Implements tsWPF.IApCabLin.ObtienePermisos
        ' Permissions under key AP.OBRAS are resolved for the current user against bd.
        Return Comun.ObtienePermisos(bd, "AP.OBRAS", apCL.dsc.idUsuario)
    End Function

    Public Function ObtieneTituloPestaña() As String Implements IApCabLin.ObtieneTituloPestaña
        Dim obra As obras = apCL.DataContext
        ' The tab shows the original title of the work currently in apCL.DataContext.
        Return obra.TituloOriginal
    End Function

    Public Sub EstableceOrigenDatosAuxiliares() Implements tsWPF.IApCabLin.EstableceOrigenDatosAuxiliares
        ' Autores: the one chosen is the one whose folder the work gets
        cbAutor.ItemsSource = (From X As autores In bd.autores Order By X.OrdenListado).ToList()
        ' Idiomas
        Dim idiomas = (From enumeracion As bdMiroLia.enumeraciones In bd.enumeraciones Where enumeracion.gruposenumeraciones.Grupo = "IDIOMA").ToList
        ' Languages and genres both come from the one enumerations table, split by group name
        ' IDIOMA or GENEROS.
        cbIdioma.ItemsSource = idiomas
        ' Generos
        Dim generos = (From enumeracion As bdMiroLia.enumeraciones In bd.enumeraciones Where enumeracion.gruposenumeraciones.Grupo = "GENEROS").ToList
        cbGenero.ItemsSource = generos
        ' Coleccion
        cbColeccion.ItemsSource = (From X As colecciones In bd.colecciones Order By X.Descripcion).ToList()
        ' Obra al pasar a versiones

        Dim acciones As New List(Of Accion)
        ' Id 1 is the value apCL_EjecutarAccion handles to add a version.
        acciones.Add(New Accion With {.idAccion = 1, .Descripcion = "AÑADIR NUEVA VERSIÓN"})
        apCL.ContenedorCL.cbAcciones.ItemsSource = acciones

        ' Preselects the only action so it can run without choosing it first.
        apCL.ContenedorCL.beAcciones.EditValue = acciones.First().idAccion

    End Sub

    Public Function ObtieneDataContext(ValorCampoIndice As Object) As Object Implements IApCabLin.ObtieneDataContext
        Dim obra As obras
        If ValorCampoIndice Is Nothing Then
            obra = New obras
            If idAutor.HasValue Then
                obra.idAutor = idAutor
                ' First throws if no author has that id.
                obra.autores = bd.autores.First(Function(x) x.idAutores = idAutor)
            End If
        Else
            Dim idObra As Integer = CInt(ValorCampoIndice)
            ' First throws if no work has that id.
            obra = bd.obras.First(Function(x) x.idObras = idObra)
        End If
        apCL.DataContext = obra

        ' The grids bind to the entity's navigation collections, so rows edited in them are
        ' tracked by bd and saved with the work.
        gcVersiones.ItemsSource = obra.obrasversion
        gcGeneros.ItemsSource = obra.generos
        gcColeccion.ItemsSource = obra.obrascolecciones

        Return obra
    End Function
#End Region


End Class
