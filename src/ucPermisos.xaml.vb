Imports DevExpress.Xpf.Bars
Imports DevExpress.Xpf.Grid
Imports bdMiroLia
Imports tsl5
Imports tsl5.Datos
Imports tsWPF


Public Class ucPermisos
    Implements IApLineas

    ''' <summary>
    ''' Set only by ObtieneContexto; EstableceDataContext and ObtienePermisos read it, so
    ''' ObtieneContexto must run before them or they work on a null context.
    ''' </summary>
    Dim bd As miroliaEntities


    ''' <summary>
    ''' Host assigned in EstableceApLin and declared WithEvents so that ApLineas_Enlazar receives
    ''' its Enlazar event; Nuevo and Enlazar pass its dcfg, dcn, dsc and OtrosParametros on to the
    ''' editor they open.
    ''' </summary>
    Private WithEvents ApLineas As ApLineas

#Region "IApLineas"

    Public ReadOnly Property Titulo As String Implements IApLineas.Titulo
        Get
            Return "Permisos"
        End Get
    End Property

    ''' <summary>
    ''' Loads every permiso ordered by Descripcion, returns the list through the ByRef parameter and
    ''' binds the grid to that same list; on failure the message is shown and DataContext keeps its
    ''' previous value.
    ''' </summary>
    Public Sub EstableceDataContext(ByRef DataContext As Object) Implements IApLineas.EstableceDataContext
        Try
            Dim permisos As List(Of bdMiroLia.permisos)
            permisos = (From d In bd.permisos Order By d.Descripcion).ToList

            DataContext = permisos
            Me.gc.ItemsSource = permisos
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Public ReadOnly Property NombreTablaBase As String Implements IApLineas.NombreTablaBase
        Get
            Return "permisos"
        End Get
    End Property

    Public Sub Nuevo() Implements IApLineas.Nuevo
        Dim nuevopermiso As New ucPermiso
        Dim ventana As dxwInicio
        ' CType throws if the hosting window is not a dxwInicio, whose grupodoc receives the
        ' editor.
        ventana = CType(Window.GetWindow(Me), dxwInicio)
        ' Opens a ucPermiso editor with Nothing in the argument where ApLineas_Enlazar passes the
        ' selected idPermiso.
        ApCabLin.AbrirUcCL(nuevopermiso, ventana.grupodoc, Nothing, ApLineas.dcfg, ApLineas.dcn, 0, ApLineas.dsc, ApLineas.OtrosParametros, Nothing, True, Nothing)
    End Sub

    Public Sub EstableceApLin(ApLin As ApLineas) Implements IApLineas.EstableceApLin
        Me.ApLineas = ApLin
    End Sub

    Public Function ObtieneContexto(dcn As DatosConexionCliente) As System.Data.Objects.ObjectContext Implements IApLineas.ObtieneContexto
        bd = Utilidades.NuevaConexion(dcn.BasesDatos(0))
        Return bd
    End Function

    Public Function ObtienePermisos() As tsWPF.Permisos Implements IApLineas.ObtienePermisos
        ' Permissions are looked up under the key "AP.PERMISOS" for the user in the host's dsc.
        Return Comun.ObtienePermisos(bd, "AP.PERMISOS", ApLineas.dsc.idUsuario)
    End Function

    Public Function ObtieneRejilla() As tsGridControl Implements IApLineas.ObtieneRejilla
        Return gc
    End Function
#End Region

    Private Sub ApLineas_Enlazar(Celda As EditGridCellData, Defecto As Boolean) Handles ApLineas.Enlazar
        ' Reads idPermiso late-bound from the first selected row; throws when no row is selected.
        Dim idpermiso As Integer = Me.gc.SelectedItems(0).idPermiso
        Dim permisoacl As New ucPermiso()
        Dim ventana As dxwInicio
        ventana = CType(Window.GetWindow(Me), dxwInicio)
        ApCabLin.AbrirUcCL(permisoacl, ventana.grupodoc, Nothing, ApLineas.dcfg, ApLineas.dcn, 0, ApLineas.dsc, ApLineas.OtrosParametros, idpermiso, True, Nothing)
    End Sub

    Public Function ObtieneCampoIndice() As String Implements IApLineas.ObtieneCampoIndice
        ' Matches the property that ApLineas_Enlazar reads from the selected row.
        Return "idPermiso"
    End Function
End Class
