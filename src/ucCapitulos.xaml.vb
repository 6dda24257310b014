' Lists every chapter in a grid and opens a ucCapitulo to edit the chosen chapter or to create a
' new one. The host must call ObtieneContexto, which sets bd, and EstableceApLin, which sets
' ApLineas, before EstableceDataContext or ObtienePermisos, since both read those fields. Action 1
' asks the Mirolia service for each chapter's file states and keeps them in EstadosCapitulos. The
' unbound column handler reads that array to fill the MP3, OGG and "correcto" columns, and shows
' placeholder values until the action has run.
Imports System.Windows
Imports System.Windows.Markup
Imports tsWPF
Imports DevExpress.Xpf.Grid
Imports System.Data.Entity
Imports DevExpress.Xpf.Core
Imports GestionMirolia.servicioMirolia

Partial Public Class ucCapitulos
    Implements IApLineas

    ''' <summary>
    ''' Stays Nothing until ObtieneContexto runs, and the chapter query and the permission lookup
    ''' both use it.
    ''' </summary>
    Private bd As bdMiroLia.miroliaEntities

    <DebuggerNonUserCode()>
    Public Sub New()
        Me.InitializeComponent()
    End Sub

    Private WithEvents ApLineas As tsWPF.ApLineas
    ''' <summary>
    ''' Stays Nothing until action 1 succeeds, and the unbound handler reads Nothing as "no data
    ''' loaded yet".
    ''' </summary>
    Private EstadosCapitulos As EstadoCapitulo()

    Public ReadOnly Property Titulo As String Implements IApLineas.Titulo
        Get
            Return "Capitulos"
        End Get
    End Property

    ''' <summary>
    ''' Only action 1 is handled, and any other id does nothing.
    ''' </summary>
    Private Sub ApLineas_EjecutarAccion(sender As Object, e As DevExpress.Xpf.Bars.ItemClickEventArgs, idAccion As Integer) Handles ApLineas.EjecutarAccion

        Select Case idAccion
            Case 1

                Try
                    ' The Finally block closes the splash even when the service call fails, and
                    ' its own Try keeps an error from Close from escaping.
                    DXSplashScreen.Show(Of SplashScreenJalberen)()
                    DXSplashScreen.SetState("Obteniendo Estados de ficheros de capítulos ...")

                    Dim cl As ServiciosMiroLiaClient = ObtieneWCFServicioMirolia(bd)
                    ' idObraVersion is never assigned, so the service call passes Nothing.
                    Dim idObraVersion As Integer?
                    EstadosCapitulos = cl.ObtieneEstadoCapitulos(idObraVersion)
                    ' RefreshData makes the grid ask the unbound handler again, so it picks up the
                    ' newly loaded states.
                    gc.RefreshData()
                    gcEstadoMP3.Visible = True
                    gcEstadoOGG.Visible = True
                    gcCorrecto.Visible = True
                Catch ex As Exception
                    ' A failure is only written to debug output, and EstadosCapitulos keeps its
                    ' earlier value.
                    Debug.Write(ex.Message)
                Finally
                    Try
                        DXSplashScreen.Close()

                    Catch : End Try

                End Try

        End Select

    End Sub


    ''' <summary>
    ''' Defecto picks the key source: the first selected row when True, or the row of the given cell
    ''' when False.
    ''' </summary>
    Private Sub ApLineas_Enlazar(Celda As DevExpress.Xpf.Grid.EditGridCellData, Defecto As Boolean) Handles ApLineas.Enlazar
        If Defecto Then
            ' This needs at least one selected row. It passes the first row's idCapitulos as the
            ' key to a new ucCapitulo.
            Dim idCapitulo As Integer = Me.gc.SelectedItems(0).idCapitulos
            Dim uc = New ucCapitulo
            ApCabLin.AbrirUcCL(uc, CType(Window.GetWindow(Me), dxwInicio).grupodoc, Nothing, Me.ApLineas.dcfg, Me.ApLineas.dcn, 0, Me.ApLineas.dsc, Me.ApLineas.OtrosParametros, idCapitulo, True, Nothing)
        Else
            Dim capitulo = CType(Celda.RowData.Row, bdMiroLia.capitulos)
            Dim uc = New ucCapitulo
            ApCabLin.AbrirUcCL(uc, CType(Window.GetWindow(Me), dxwInicio).grupodoc, Nothing, Me.ApLineas.dcfg, Me.ApLineas.dcn, 0, Me.ApLineas.dsc, Me.ApLineas.OtrosParametros, capitulo.idCapitulos, True, Nothing)
        End If


    End Sub

    Public Overloads Sub EstableceDataContext(ByRef DataContext As Object) Implements IApLineas.EstableceDataContext
        Try


            ' Sorts by the author's OrdenListado, then the work-version title, then chapter Orden,
            ' and Include loads the author and work data with the same query.
            Dim l = (From c In bd.capitulos
                     Order By c.obrasversion.obras.autores.OrdenListado, c.obrasversion.Titulo, c.Orden).Include("obrasversion.obras.autores").ToList
            ' DataContext is ByRef, so the caller gets the same list the grid shows.
            DataContext = l
            Me.gc.ItemsSource = l

            Dim Acciones As New List(Of Accion)
            ' idAccion 1 must match the Case 1 in ApLineas_EjecutarAccion.
            Acciones.Add(New Accion With {.idAccion = 1, .Descripcion = "VER ESTADO DE CAPÍTULOS"})
            ApLineas.ContenedorL.cbAcciones.ItemsSource = Acciones
            ApLineas.ContenedorL.beAcciones.EditValue = Acciones.First.idAccion

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Public ReadOnly Property NombreTablaBase As String Implements IApLineas.NombreTablaBase
        Get
            Return "capitulos"
        End Get
    End Property

    Public Sub Nuevo() Implements IApLineas.Nuevo
        Dim ucCapitulo = New ucCapitulo
        ApCabLin.AbrirUcCL(ucCapitulo, CType(Window.GetWindow(Me), dxwInicio).grupodoc, Nothing, Me.ApLineas.dcfg, Me.ApLineas.dcn, 0, Me.ApLineas.dsc, Me.ApLineas.OtrosParametros, Nothing, True, Nothing)
    End Sub

    Public Sub EstableceApLin(ApLin As ApLineas) Implements IApLineas.EstableceApLin
        ApLineas = ApLin
    End Sub

    Public Function ObtieneContexto(dcn As tsl5.Datos.DatosConexionCliente) As System.Data.Objects.ObjectContext Implements IApLineas.ObtieneContexto
        ' Opens a new context on the first database of the connection data and stores it in bd for
        ' the other members to use.
        bd = bdMiroLia.Utilidades.NuevaConexion(dcn.BasesDatos(0))
        Return bd
    End Function

    Public Function ObtienePermisos() As Permisos Implements IApLineas.ObtienePermisos
        Dim Permisos = Comun.ObtienePermisos(bd, "AP.CAPITULOS", Me.ApLineas.dsc.idUsuario)
        ' Creating records is turned off here whatever the stored permissions allow, so new
        ' chapters are not created through that permission.
        Permisos.Nuevos = False
        Return Permisos
    End Function

    Public Function ObtieneRejilla() As tsWPF.tsGridControl Implements IApLineas.ObtieneRejilla
        Return gc
    End Function

    Public Function ObtieneCampoIndice() As String Implements IApLineas.ObtieneCampoIndice
        Return "idCapitulos"
    End Function

    ''' <summary>
    ''' Fills each unbound cell from the state entry whose idCapitulo matches the row. For example,
    ''' if row 7 has EstadoMP3 "Correcto" and EstadoOGG "Pendiente", its "correcto" cell gets False.
    ''' </summary>
    Private Sub gc_CustomUnboundColumnData(sender As Object, e As DevExpress.Xpf.Grid.GridColumnDataEventArgs)
        If e.IsGetData Then

            Dim idCapitulos = CInt(e.GetListSourceFieldValue("idCapitulos"))
            If IsNothing(EstadosCapitulos) Then
                ' Field names are lowercased, so the matching does not depend on case.
                If e.Column.FieldName.ToLower = "correcto" Then
                    e.Value = True
                Else
                    e.Value = "Sin Información"
                End If
                Return
            End If
            Select Case e.Column.FieldName.ToLower
                Case "estadomp3"
                    ' A chapter with no entry in the service result shows "Sin Información" in
                    ' this column.
                    If EstadosCapitulos.Any(Function(x) x.idCapitulo = idCapitulos) Then
                        e.Value = EstadosCapitulos.First(Function(x) x.idCapitulo = idCapitulos).EstadoMP3
                    Else
                        e.Value = "Sin Información"
                    End If

                Case "estadoogg"
                    If EstadosCapitulos.Any(Function(x) x.idCapitulo = idCapitulos) Then
                        e.Value = EstadosCapitulos.First(Function(x) x.idCapitulo = idCapitulos).EstadoOGG
                    Else
                        e.Value = "Sin Información"
                    End If

                Case "correcto"

                    If EstadosCapitulos.Any(Function(x) x.idCapitulo = idCapitulos) Then
                        ' And evaluates both sides, and the result is True only when both states
                        ' are exactly "Correcto".
                        e.Value = EstadosCapitulos.First(Function(x) x.idCapitulo = idCapitulos).EstadoOGG = "Correcto" _
                            And EstadosCapitulos.First(Function(x) x.idCapitulo = idCapitulos).EstadoMP3 = "Correcto"
                    Else
                        e.Value = "False"
                    End If

            End Select
        End If

    End Sub
End Class
