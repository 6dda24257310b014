' Working replacement for the maker's tsWPF.ApLineas: opens a list screen in a document with its bar (New, Open, Refresh, actions).

Public Class ApLineas
    Public dcfg As DatosConfiguracionCliente
    Public dcn As DatosConexionCliente
    Public dsc As DatosSesionCliente
    Public OtrosParametros As String = ""
    Public ReadOnly ContenedorL As ContenedorDocumento

    Public Event Enlazar(Celda As EditGridCellData, Defecto As Boolean)
    Public Event EjecutarAccion(sender As Object, e As ItemClickEventArgs, idAccion As Integer)

    Private ReadOnly uc As IApLineas
    Private datos As Object

    Private Sub New(uc As IApLineas)
        Me.uc = uc
        ContenedorL = New ContenedorDocumento(CType(uc, UIElement))
    End Sub

    ''' <summary>The method the menus name: opens the list control whose full type name is parametro in ventana's grupodoc.</summary>
    Public Shared Sub AbrirUcL(parametro As String, ventana As Object, dcfg As DatosConfiguracionCliente, dcn As DatosConexionCliente, dsc As DatosSesionCliente, tag As Object)
        Try
            Dim tipo = tsl5.Rutinas.FindType(parametro)
            If tipo Is Nothing Then Throw New TypeLoadException("No se encuentra la pantalla " & parametro)
            Dim grupo = CType(CType(ventana, FrameworkElement).FindName("grupodoc"), DocumentGroup)
            Dim ap As New ApLineas(CType(Activator.CreateInstance(tipo), IApLineas)) With {.dcfg = dcfg, .dcn = dcn, .dsc = dsc}
            ap.Mostrar(grupo)
        Catch ex As Exception
            Aviso(ex)
        End Try
    End Sub

    Private Sub Mostrar(grupo As DocumentGroup)
        Dim tab As TabItem = Nothing
        Try
            Dim btNuevo = ContenedorL.Boton("Nuevo", Sub() uc.Nuevo())
            ContenedorL.Boton("Abrir", AddressOf Abre)
            ContenedorL.Boton("Refrescar", AddressOf Refresca)
            ContenedorL.Acciones(AddressOf Ejecuta)
            tab = Documentos.Abre(grupo, ContenedorL, uc.Titulo)
            uc.EstableceApLin(Me)
            uc.ObtieneContexto(dcn)
            Dim permisos = uc.ObtienePermisos()
            If Not permisos.Consultar Then Throw New UnauthorizedAccessException("No tiene permiso para consultar " & uc.Titulo)
            btNuevo.IsEnabled = permisos.Nuevos
            Dim rejilla = uc.ObtieneRejilla()
            If rejilla IsNot Nothing Then
                AddHandler rejilla.MouseDoubleClick, Sub(s, e)
                                                         If EsCelda(e) Then Enlaza(rejilla, rejilla.CurrentItem)
                                                     End Sub
            End If
            uc.EstableceDataContext(datos)
        Catch ex As Exception
            Cierra(tab)
            Aviso(ex)
        End Try
    End Sub

    Private Sub Enlaza(rejilla As tsGridControl, fila As Object)
        If fila IsNot Nothing Then RaiseEvent Enlazar(New EditGridCellData(rejilla.CurrentColumn, fila), rejilla.ConfiguracionDefecto)
    End Sub

    Private Sub Abre(sender As Object, e As RoutedEventArgs)
        Dim rejilla = uc.ObtieneRejilla()
        Dim fila = rejilla.CurrentItem
        If fila Is Nothing AndAlso rejilla.SelectedItems IsNot Nothing AndAlso rejilla.SelectedItems.Count > 0 Then fila = rejilla.SelectedItems(0)
        Enlaza(rejilla, fila)
    End Sub

    ''' <summary>Reloads the list from a new context, so rows saved by editors are shown as they are now.</summary>
    Private Sub Refresca(sender As Object, e As RoutedEventArgs)
        Try
            uc.ObtieneContexto(dcn)
            uc.EstableceDataContext(datos)
        Catch ex As Exception
            Aviso(ex)
        End Try
    End Sub

    Private Sub Ejecuta(sender As Object, e As RoutedEventArgs)
        If ContenedorL.beAcciones.EditValue IsNot Nothing Then RaiseEvent EjecutarAccion(sender, Nothing, CInt(ContenedorL.beAcciones.EditValue))
    End Sub
End Class
