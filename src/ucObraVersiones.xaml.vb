' Shows every work version in a grid and opens the detail editor `ucObraVersion` for an existing
' or a new version. The host `ApLineas` hands itself in through `EstableceApLin` and gets the
' entity context from `ObtieneContexto`, which is the only place `bd` is set.
' `EstableceDataContext` and `ObtienePermisos` both read `bd`, so `ObtieneContexto` must run
' before them. `Enlazar`, `Nuevo` and `ObtienePermisos` also need `ApLineas` to be set already,
' since they use its connection, configuration and session data.
Imports System.Windows

Public Class ucObraVersiones
    Implements tsWPF.IApLineas

    Private bd As bdMiroLia.miroliaEntities

    Private WithEvents ApLineas As tsWPF.ApLineas

    ReadOnly Property Titulo As String Implements tsWPF.IApLineas.Titulo
        Get
            Titulo = "Versiones"
        End Get
    End Property

    ''' <summary>
    ''' Both branches open a new `ucObraVersion` through `AbrirUcCL` and differ only in where the id
    ''' comes from. With `Defecto` set, the id comes from the grid selection; otherwise it comes
    ''' from the entity behind the clicked cell.
    ''' </summary>
    Private Sub ApLineas_Enlazar(Celda As DevExpress.Xpf.Grid.EditGridCellData, Defecto As Boolean) Handles ApLineas.Enlazar
        If Defecto Then
            ' Needs at least one selected row, otherwise index 0 throws. Only the first selected
            ' row's version is opened.
            Dim idObrasVersion As Integer = gc.SelectedItems(0).idObrasVersion
            Dim nuevoucObraVersion = New ucObraVersion
            ' The hosting window must be a `dxwInicio`, because its `grupodoc` is passed as the
            ' group the editor opens in; with any other window the cast throws.
            Dim mw = CType(Window.GetWindow(Me), dxwInicio)
            tsWPF.ApCabLin.AbrirUcCL(nuevoucObraVersion, mw.grupodoc, Nothing, ApLineas.dcfg, ApLineas.dcn, 0, ApLineas.dsc, ApLineas.OtrosParametros, idObrasVersion, True, Nothing)
        Else
            ' This cast holds because the grid's rows are the `obrasversion` list bound in
            ' `EstableceDataContext`.
            Dim ov As bdMiroLia.obrasversion = DirectCast(Celda.RowData.Row, bdMiroLia.obrasversion)
            Dim nuevoucObraVersion = New ucObraVersion
            Dim mw = CType(Window.GetWindow(Me), dxwInicio)
            tsWPF.ApCabLin.AbrirUcCL(nuevoucObraVersion, mw.grupodoc, Nothing, ApLineas.dcfg, ApLineas.dcn, 0, ApLineas.dsc, ApLineas.OtrosParametros, ov.idObrasVersion, True, Nothing)
        End If
    End Sub

    Public Sub EstableceDataContext(ByRef DataContext As Object) Implements tsWPF.IApLineas.EstableceDataContext
        Try
            ' `ToList` runs the query immediately, so a database error is caught below and not
            ' raised later inside the grid. Rows are sorted by the author's `OrdenListado`, and
            ' ties go by title: an author with order 1 lists all their versions, A to Z, before an
            ' author with order 2.
            Dim versiones = bd.obrasversion.OrderBy(Function(o) o.obras.autores.OrdenListado).ThenBy(Function(o) o.Titulo).ToList
            ' `DataContext` is passed `ByRef`, so the caller gets the same list the grid shows.
            DataContext = versiones
            gc.ItemsSource = versiones
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ReadOnly Property NombreTablaBase As String Implements tsWPF.IApLineas.NombreTablaBase
        Get
            NombreTablaBase = "obrasversion"
        End Get
    End Property

    Public Sub Nuevo() Implements tsWPF.IApLineas.Nuevo
        Dim nuevoucObraVersion = New ucObraVersion
        Dim mw = CType(Window.GetWindow(Me), dxwInicio)
        ' This is the same call as in `Enlazar`, with `Nothing` in place of an id.
        tsWPF.ApCabLin.AbrirUcCL(nuevoucObraVersion, mw.grupodoc, Nothing, ApLineas.dcfg, ApLineas.dcn, 0, ApLineas.dsc, ApLineas.OtrosParametros, Nothing, True, Nothing)
    End Sub

    Public Sub EstableceApLin(ApLin As tsWPF.ApLineas) Implements tsWPF.IApLineas.EstableceApLin
        Me.ApLineas = ApLin
    End Sub

    Public Function ObtieneContexto(dcn As tsl5.Datos.DatosConexionCliente) As System.Data.Objects.ObjectContext Implements tsWPF.IApLineas.ObtieneContexto
        ' Each call builds a fresh context on the first database of the connection and replaces
        ' the previous `bd`.
        bd = bdMiroLia.Utilidades.NuevaConexion(dcn.BasesDatos.Item(0))
        Return bd
    End Function

    Public Function ObtienePermisos() As tsWPF.Permisos Implements tsWPF.IApLineas.ObtienePermisos
        Dim p = Comun.ObtienePermisos(bd, "AP.OBRASVERSION", ApLineas.dsc.idUsuario)
        ' The "new" right is forced off whatever the stored permission grants.
        p.Nuevos = False
        Return p
    End Function

    Public Function ObtieneRejilla() As tsWPF.tsGridControl Implements tsWPF.IApLineas.ObtieneRejilla
        Return gc
    End Function

    ''' <summary>
    ''' This names the same field that `Enlazar` reads to pick the version to open.
    ''' </summary>
    Public Function ObtieneCampoIndice() As String Implements tsWPF.IApLineas.ObtieneCampoIndice
        Return "idObrasVersion"
    End Function

End Class
