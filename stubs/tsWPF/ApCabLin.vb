' Working replacement for the maker's tsWPF.ApCabLin: opens an editor screen in a document and loads, validates, saves and deletes its record.

Public Class ApCabLin
    ' Shared: the start window imports this type and uses them unqualified.
    Public Shared dcfg As New DatosConfiguracionCliente
    Public Shared dcn As New DatosConexionCliente
    Public Shared dsc As New DatosSesionCliente

    Public OtrosParametros As String = ""
    Public ReadOnly ContenedorCL As ContenedorDocumento
    Public ReadOnly ErroresValidacion As New ErroresValidacion
    Public ValidarControles As Boolean = True
    Public Refrescar As Boolean

    Public Event AntesGuardar(sender As Object, e As ItemClickEventArgs, ByRef Cancelar As Boolean, ByRef MensajesError As Hashtable)
    Public Event DespuesGuardar(sender As Object, e As ItemClickEventArgs, Cancelar As Boolean)
    Public Event EjecutarAccion(sender As Object, e As ItemClickEventArgs, idAccion As Integer)
    Public Event Enlazar(Celda As EditGridCellData, Defecto As Boolean)
    Public Event EstadoCambiado(EstadoAnterior As EstadosCablin, EstadoNuevo As EstadosCablin)
    Public Event ValidarControl(sender As Object, e As ValidationEventArgs, ByRef ev As ErrorValidacion, ByRef ValorOriginalCambiado As Object)

    Private ReadOnly uc As IApCabLin
    Private ReadOnly control As FrameworkElement
    Private tab As TabItem
    Private contexto As ObjectContext
    Private perm As Permisos
    Private btGuardar, btEliminar As Button
    Private valorInicial As Object
    Private _datos As Object
    Private _estado As EstadosCablin = EstadosCablin.Alta
    Private cargando As Boolean

    Private Sub New(uc As IApCabLin)
        Me.uc = uc
        control = CType(uc, FrameworkElement)
        ContenedorCL = New ContenedorDocumento(control)
    End Sub

    ''' <summary>Opens the editor uc in a new document of grupo, on the record whose key is ValorCampoIndice (Nothing: a new one).</summary>
    Public Shared Sub AbrirUcCL(uc As Object, grupo As DocumentGroup, Optional Padre As Object = Nothing,
                                Optional dcfg As DatosConfiguracionCliente = Nothing, Optional dcn As DatosConexionCliente = Nothing,
                                Optional Modo As Integer = 0, Optional dsc As DatosSesionCliente = Nothing,
                                Optional OtrosParametros As String = "", Optional ValorCampoIndice As Object = Nothing,
                                Optional Mostrar As Boolean = True, Optional Extra As Object = Nothing)
        If dcfg IsNot Nothing Then ApCabLin.dcfg = dcfg
        If dcn IsNot Nothing Then ApCabLin.dcn = dcn
        If dsc IsNot Nothing Then ApCabLin.dsc = dsc
        Dim ap As New ApCabLin(CType(uc, IApCabLin)) With {.OtrosParametros = OtrosParametros, .valorInicial = ValorCampoIndice}
        ap.Abre(grupo)
    End Sub

    ''' <summary>The record shown; also the screen's DataContext.</summary>
    Public Property DataContext As Object
        Get
            Return _datos
        End Get
        Set(value As Object)
            Dim anterior = TryCast(_datos, INotifyPropertyChanged)
            If anterior IsNot Nothing Then RemoveHandler anterior.PropertyChanged, AddressOf RegistroCambiado
            _datos = value
            Dim nuevo = TryCast(value, INotifyPropertyChanged)
            If nuevo IsNot Nothing Then AddHandler nuevo.PropertyChanged, AddressOf RegistroCambiado
            control.DataContext = value
        End Set
    End Property

    Public Property Estado As EstadosCablin
        Get
            Return _estado
        End Get
        Private Set(value As EstadosCablin)
            If value = _estado Then Return
            Dim anterior = _estado
            _estado = value
            RaiseEvent EstadoCambiado(anterior, value)
        End Set
    End Property

    Private Sub Abre(grupo As DocumentGroup)
        Try
            btGuardar = ContenedorCL.Boton("Guardar", Sub(s, e) Guardar(s))
            btEliminar = ContenedorCL.Boton("Eliminar", AddressOf Elimina)
            ContenedorCL.Boton("Refrescar", Sub() RefrescaUC())
            ContenedorCL.Acciones(AddressOf Ejecuta)
            tab = Documentos.Abre(grupo, ContenedorCL, uc.Titulo)
            uc.EstableceApCabLin(Me)
            contexto = uc.ObtieneContexto(dcn)
            perm = uc.ObtienePermisos()
            If Not perm.Consultar Then Throw New UnauthorizedAccessException("No tiene permiso para consultar " & uc.Titulo)
            uc.EstableceOrigenDatosAuxiliares()
            Carga(valorInicial)
            EnlazaControles()
        Catch ex As Exception
            Cierra(tab)
            Aviso(ex)
        End Try
    End Sub

    Private Sub Carga(valor As Object)
        cargando = True
        Try
            DataContext = uc.ObtieneDataContext(valor)
            Estado = If(EsNuevo(), EstadosCablin.Alta, EstadosCablin.Visualizar)
        Finally
            cargando = False
        End Try
        Actualiza()
    End Sub

    Private Function EsNuevo() As Boolean
        Dim ent = TryCast(DataContext, EntityObject)
        Return ent Is Nothing OrElse ent.EntityState = Data.EntityState.Detached OrElse ent.EntityState = Data.EntityState.Added
    End Function

    ''' <summary>Tab header and the bar's buttons as the record and the permissions allow.</summary>
    Private Sub Actualiza()
        Dim titulo = uc.Titulo
        Try
            titulo &= " " & uc.ObtieneTituloPestaña()
        Catch
        End Try
        tab.Header = titulo
        btGuardar.IsEnabled = PuedeGuardar()
        btEliminar.IsEnabled = perm.Eliminar AndAlso Not EsNuevo()
    End Sub

    Private Function PuedeGuardar() As Boolean
        Return If(Estado = EstadosCablin.Alta, perm.Nuevos, perm.Modificar)
    End Function

    Private Sub RegistroCambiado(sender As Object, e As PropertyChangedEventArgs)
        If Not cargando AndAlso Estado = EstadosCablin.Visualizar Then Estado = EstadosCablin.Editando
    End Sub

    ''' <summary>Double-clicks on grid cells raise Enlazar; editors in a tsLayoutItem raise ValidarControl when they validate.</summary>
    Private Sub EnlazaControles()
        For Each elemento In Descendientes(control)
            Dim rejilla = TryCast(elemento, tsGridControl)
            If rejilla IsNot Nothing Then
                AddHandler rejilla.MouseDoubleClick, Sub(s, e)
                                                         If EsCelda(e) AndAlso rejilla.CurrentItem IsNot Nothing Then
                                                             Enlaza(New EditGridCellData(rejilla.CurrentColumn, rejilla.CurrentItem))
                                                         End If
                                                     End Sub
            End If
            Dim item = TryCast(elemento, tsLayoutItem)
            If item IsNot Nothing AndAlso TypeOf item.Content Is BaseEdit Then
                AddHandler CType(item.Content, BaseEdit).Validate, AddressOf EditorValidado
            End If
        Next
    End Sub

    Private Sub Enlaza(celda As EditGridCellData)
        RaiseEvent Enlazar(celda, False)
    End Sub

    Private Sub EditorValidado(sender As Object, e As ValidationEventArgs)
        If Not ValidarControles Then Return
        Dim ev As ErrorValidacion = Nothing
        Dim valorOriginal As Object = Nothing
        RaiseEvent ValidarControl(sender, e, ev, valorOriginal)
        If ev IsNot Nothing Then
            ErroresValidacion.AgregaError(ev, e)
        Else
            ErroresValidacion.EliminaErroresDe(sender)
        End If
    End Sub

    Private Sub Ejecuta(sender As Object, e As RoutedEventArgs)
        If ContenedorCL.beAcciones.EditValue IsNot Nothing Then RaiseEvent EjecutarAccion(sender, Nothing, CInt(ContenedorCL.beAcciones.EditValue))
    End Sub

    ''' <summary>Saves the record. Returns True when nothing was saved (cancelled, invalid, not allowed or failed).</summary>
    ''' <param name="Opcion3">Kept for the callers; it changes nothing.</param>
    ''' <param name="Opcion4">Kept for the callers; it changes nothing.</param>
    Public Function Guardar(Optional sender As Object = Nothing, Optional e As ItemClickEventArgs = Nothing, Optional Opcion3 As Boolean = False, Optional Opcion4 As Boolean = False) As Boolean
        Try
            If Not PuedeGuardar() Then
                DXMessageBox.Show("No tiene permiso para guardar " & uc.Titulo, "Atención")
                Return True
            End If
            Dim ent = TryCast(DataContext, EntityObject)
            If ent IsNot Nothing AndAlso ent.EntityState = Data.EntityState.Detached Then contexto.AddObject(uc.NombreTablaBase, ent)

            Dim cancelar As Boolean = False
            Dim mensajes As New Hashtable
            Dim previos = ErroresValidacion.Errores.Keys.ToList
            RaiseEvent AntesGuardar(sender, e, cancelar, mensajes)
            If cancelar OrElse mensajes.Count > 0 OrElse ErroresValidacion.Errores.Count > 0 Then
                Dim textos = mensajes.Values.Cast(Of Object).Select(Function(m) CStr(m)).
                    Concat(ErroresValidacion.Errores.Values.Select(Function(x) x.Mensaje)).Distinct.ToList
                ' Errors raised by AntesGuardar belong to this attempt only; those from the editors stay.
                For Each campo In ErroresValidacion.Errores.Keys.Except(previos).ToList
                    ErroresValidacion.EliminaError(campo)
                Next
                DXMessageBox.Show(If(textos.Count = 0, "No se ha guardado.", String.Join(vbCrLf, textos)), "Atención")
                Return True
            End If

            cargando = True
            Dim ahora = Now
            ahora = ahora.AddTicks(-(ahora.Ticks Mod TimeSpan.TicksPerSecond))
            dcfg.FechaHoraActualizacion = ahora
            Dim fecha = If(DataContext Is Nothing, Nothing, DataContext.GetType().GetProperty("Fecha"))
            If fecha IsNot Nothing AndAlso fecha.CanWrite AndAlso (fecha.PropertyType Is GetType(Date) OrElse fecha.PropertyType Is GetType(Date?)) Then
                fecha.SetValue(DataContext, ahora)
            End If
            contexto.SaveChanges()
            cargando = False

            RaiseEvent DespuesGuardar(sender, e, False)
            Estado = EstadosCablin.Visualizar
            Actualiza()
            Return False
        Catch ex As Exception
            Aviso(ex)
            Return True
        Finally
            cargando = False
        End Try
    End Function

    Private Sub Elimina(sender As Object, e As RoutedEventArgs)
        If MessageBox.Show("¿Eliminar " & CStr(tab.Header) & "?", "Atención", MessageBoxButton.YesNo, MessageBoxImage.Question) <> MessageBoxResult.Yes Then Return
        Try
            Dim ent = TryCast(DataContext, EntityObject)
            If ent IsNot Nothing AndAlso ent.EntityState <> Data.EntityState.Detached Then
                contexto.DeleteObject(ent)
                contexto.SaveChanges()
            End If
            Cierra(tab)
        Catch ex As Exception
            Aviso(ex)
            RefrescaUC()
        End Try
    End Sub

    ''' <summary>Reloads the record from a new context (a new record stays new).</summary>
    Public Sub RefrescaUC()
        Refrescar = False
        Try
            Dim valor As Object = Nothing
            If Not EsNuevo() Then
                Dim clave = DataContext.GetType().GetProperty(uc.CampoIndice, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
                valor = If(clave Is Nothing, valorInicial, clave.GetValue(DataContext))
            End If
            ErroresValidacion.Errores.Clear()
            contexto = uc.ObtieneContexto(dcn)
            uc.EstableceOrigenDatosAuxiliares()
            Carga(valor)
        Catch ex As Exception
            Aviso(ex)
        End Try
    End Sub
End Class
