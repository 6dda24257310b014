' A WPF control for editing one chapter record. It works through a generic header/line host: by
' implementing IApCabLin it gives the ApCabLin host the context, permissions, tab title, actions
' and entity to bind, and it handles the host's save, action and state events. ObtieneContexto
' must run before the other members, because it creates the context bd that they query. Loading a
' chapter shows its HTML file, or a configured URL, in the embedded browser and asks a WCF service
' for its MP3 and OGG states. The button opens a document editor, and the editor's save callback
' stores RTF and HTML bytes and saves the record.
Imports bdMiroLia
Imports tsWPF
Imports System.IO
Imports DevExpress.Xpf.Bars
Imports DevExpress.XtraRichEdit
Imports DevExpress.Xpf.Core
Imports System.Windows

Partial Public Class ucCapitulo
    Implements tsWPF.IApCabLin
    ''' <summary>
    ''' Set only in ObtieneContexto; every query below relies on that call having run first.
    ''' </summary>
    Private bd As miroliaEntities

    ''' <summary>
    ''' Assigned by the host in EstableceApCabLin; WithEvents links the Handles methods below to its
    ''' events.
    ''' </summary>
    Private WithEvents apCL As ApCabLin

    ''' <summary>
    ''' Optional; when it has a value, new chapters built in ObtieneDataContext are attached to this
    ''' work version.
    ''' </summary>
    Friend idObraVersion As Integer?


    Private Sub apCL_AntesGuardar(sender As Object, e As ItemClickEventArgs, ByRef Cancelar As Boolean, ByRef MensajesError As Hashtable) Handles apCL.AntesGuardar
    End Sub

    ''' <summary>
    ''' After a save, reloads the preview: the stored HTML file when idFicheroHTML is set, otherwise
    ''' the CONF.URLCAP address plus the chapter id and the Utilidades.ClaveSHA1 key of "capitulo"
    ''' plus that id. First throws if that configuration row is missing.
    ''' </summary>
    Private Sub apCL_DespuesGuardar(sender As Object, e As ItemClickEventArgs, Cancelar As Boolean) Handles apCL.DespuesGuardar
        Dim c As capitulos = apCL.DataContext
        Dim url As String = bd.enumeraciones.First(Function(x) x.Codigo = "CONF.URLCAP").ValorAlfabeticoLargo + c.idCapitulos.ToString + "&c=" + Utilidades.ClaveSHA1("capitulo" + c.idCapitulos.ToString)
        If Not c.idFicheroHTML.HasValue Then
            myWebBrowser.Navigate(url)
        Else
            myWebBrowser.NavigateToStream(New MemoryStream(c.ficheros.Binario))
        End If
    End Sub

    Private Sub apCL_EjecutarAccion(sender As Object, e As ItemClickEventArgs, idAccion As Integer) Handles apCL.EjecutarAccion
        ' The chapter id is read from the control's own DataContext.
        Dim idCapitulo = DirectCast(DataContext, capitulos).idCapitulos
        Select Case idAccion
            Case 1
                ' Action 1 is the only one offered in EstableceOrigenDatosAuxiliares. For chapter
                ' 42 this opens the CONF.URLMIROLIA address with "Capitulo.aspx?o=42&cp=" and the
                ' key of "capitulo42" appended, through Process.Start.
                Process.Start(bd.enumeraciones.First(Function(X) X.Codigo = "CONF.URLMIROLIA").ValorAlfabeticoLargo + "Capitulo.aspx?o=" & idCapitulo & "&cp=" + Utilidades.ClaveSHA1("capitulo" + idCapitulo.ToString))
        End Select
    End Sub

    Private Sub apCL_EstadoCambiado(ByVal EstadoAnterior As EstadosCablin, ByVal EstadoNuevo As EstadosCablin) Handles apCL.EstadoCambiado
        Select Case EstadoNuevo
            Case EstadosCablin.Editando
        End Select
    End Sub

#Region "Interface IApCabLin"
    Public ReadOnly Property Titulo As String Implements IApCabLin.Titulo
        Get
            Return "Capítulo"
        End Get
    End Property

    Public ReadOnly Property CampoIndice As String Implements IApCabLin.CampoIndice
        Get
            Return "idCapitulos"
        End Get
    End Property

    Public ReadOnly Property NombreTablaBase As String Implements IApCabLin.NombreTablaBase
        Get
            Return "capitulos"
        End Get
    End Property

    Public Sub EstableceApCabLin(ApCabLin As ApCabLin) Implements IApCabLin.EstableceApCabLin
        Me.apCL = ApCabLin
    End Sub

    Public Function ObtieneContexto(dcn As tsl5.Datos.DatosConexionCliente) As System.Data.Objects.ObjectContext Implements IApCabLin.ObtieneContexto
        bd = Utilidades.NuevaConexion(dcn.BasesDatos(0))
        Return bd
    End Function

    Public Function ObtienePermisos() As tsWPF.Permisos Implements IApCabLin.ObtienePermisos
        ' Takes the AP.CAPITULOS permissions of the current user but always turns off creating new
        ' records.
        Dim p As tsWPF.Permisos = Comun.ObtienePermisos(bd, "AP.CAPITULOS", apCL.dsc.idUsuario)
        p.Nuevos = False
        Return p
    End Function

    Public Function ObtieneTituloPestaña() As String Implements IApCabLin.ObtieneTituloPestaña
        Dim c As capitulos = apCL.DataContext
        Return c.CodigoCapituloNuevo
    End Function

    Public Sub EstableceOrigenDatosAuxiliares() Implements IApCabLin.EstableceOrigenDatosAuxiliares
        Dim ltAcciones As New List(Of Accion)
        ltAcciones.Add(New Accion() With {.idAccion = 1, .Descripcion = "VER PÁGINA WEB DEL CAPITULO"})
        apCL.ContenedorCL.cbAcciones.ItemsSource = ltAcciones
        ' Preselects the first action so the action selector does not start empty.
        apCL.ContenedorCL.beAcciones.EditValue = ltAcciones.First.idAccion
    End Sub

    Public Function ObtieneDataContext(ValorCampoIndice As Object) As Object Implements IApCabLin.ObtieneDataContext
        Dim c As capitulos
        ' Nothing means a new, unsaved chapter. Any other value is cast to Integer, and First
        ' throws when no chapter has that id.
        If ValorCampoIndice Is Nothing Then
            c = New capitulos
            If idObraVersion.HasValue Then
                c.idObrasVersion = idObraVersion
            End If
        Else
            Dim id As Integer = DirectCast(ValorCampoIndice, Integer)
            c = bd.capitulos.First(Function(x) x.idCapitulos = id)
            Dim url As String = bd.enumeraciones.First(Function(x) x.Codigo = "CONF.URLCAP").ValorAlfabeticoLargo + c.idCapitulos.ToString + "&c=" + Utilidades.ClaveSHA1("capitulo" + c.idCapitulos.ToString)

            ' Same preview rule as after saving, so an opened chapter shows its content at once.
            If Not c.idFicheroHTML.HasValue Then
                myWebBrowser.Navigate(url)
            Else
                myWebBrowser.NavigateToStream(New MemoryStream(c.ficheros.Binario))
            End If
            ' One service call per load; if the service fails, loading the chapter fails with it.
            Dim miroliaClient As GestionMirolia.servicioMirolia.ServiciosMiroLiaClient = Comun.ObtieneWCFServicioMirolia(bd)
            Dim estado As servicioMirolia.EstadoCapitulo = miroliaClient.ObtieneEstadoCapitulo(c.idCapitulos)
            tbEstadoMP3.EditValue = estado.EstadoMP3
            tbEstadoOGG.EditValue = estado.EstadoOGG
        End If
        Return c
    End Function
#End Region

    Private Sub Button_Click(sender As Object, e As RoutedEventArgs)
        Dim capitulo As capitulos = apCL.DataContext

        Dim editor As tsWPF.dxwEditor

        ' The host window stays hidden while the modal editor is open; Finally shows it again even
        ' when opening fails.
        Dim w As Window = Window.GetWindow(Me)
        w.Visibility = Visibility.Hidden
        Try
            ' An RTF file is preferred over HTML as the source, and with neither the editor opens
            ' empty; the output format is RTF in every case.
            If capitulo.idFicheroRTF.HasValue Then
                editor = New tsWPF.dxwEditor(New MemoryStream(capitulo.ficheros1.Binario), DocumentFormat.Rtf, DocumentFormat.Rtf, AddressOf Guardarhtml, Nothing)
            ElseIf capitulo.idFicheroHTML.HasValue Then
                editor = New tsWPF.dxwEditor(New MemoryStream(capitulo.ficheros.Binario), DocumentFormat.Html, DocumentFormat.Rtf, AddressOf Guardarhtml, Nothing)
            Else
                editor = New tsWPF.dxwEditor(Nothing, DocumentFormat.Rtf, DocumentFormat.Rtf, AddressOf Guardarhtml, Nothing)
            End If
            editor.ShowDialog()
        Catch ex As Exception
            DXMessageBox.Show(ex.Message, "Error")
        Finally
            w.Visibility = Visibility.Visible
        End Try

    End Sub

    ''' <summary>
    ''' Editor save callback: msHTML goes to ficheros and ms to ficheros1, the file the editor opens
    ''' as RTF, creating either one when absent. The record is then saved and the preview is
    ''' reloaded from the new HTML. Errors are shown in a message, not rethrown.
    ''' </summary>
    Private Sub Guardarhtml(ms As MemoryStream, msHTML As MemoryStream)
        Try
            Dim capitulo As capitulos = apCL.DataContext
            If capitulo.ficheros Is Nothing Then
                capitulo.ficheros = New ficheros
            End If
            capitulo.ficheros.Binario = msHTML.ToArray
            If capitulo.ficheros1 Is Nothing Then
                capitulo.ficheros1 = New ficheros
            End If
            capitulo.ficheros1.Binario = ms.ToArray
            apCL.Guardar(Nothing, Nothing, True, False)
            myWebBrowser.NavigateToStream(New MemoryStream(capitulo.ficheros.Binario))
        Catch ex As Exception
            DXMessageBox.Show(ex.Message, "Atención")
        End Try
    End Sub
End Class
