' Lists enumeration groups in the grid and opens the ucGrupoEnumeraciones editor, either for a
' chosen group or empty for a new one. ApLineas drives the control through IApLineas: it passes
' itself in through EstableceApLin and gets the context from ObtieneContexto. It then loads rows
' with EstableceDataContext and raises Enlazar when a row is to be opened. EstableceDataContext
' and ObtienePermisos both read through the context that ObtieneContexto creates, so that call has
' to come first.
Imports System.Data.Objects
Imports tsl5.Datos
Imports bdMiroLia.gruposenumeraciones
Imports System.Data.Objects.SqlClient
Imports bdMiroLia
Imports tsWPF
Imports DevExpress.Xpf.Grid
Imports System.Windows

Public Class ucGruposEnumeraciones
    Implements IApLineas
    ''' <summary>
    ''' Context set by ObtieneContexto and shared by the user lookup, the group queries and the
    ''' permission check.
    ''' </summary>
    Dim bd As miroliaEntities
    ''' <summary>
    ''' Declared WithEvents so ApLineas_Enlazar receives its Enlazar event once EstableceApLin
    ''' assigns it.
    ''' </summary>
    WithEvents ApLineas As ApLineas

    Public ReadOnly Property Titulo As String Implements IApLineas.Titulo
        Get
            Return "Grupos de Enumeraciones"
        End Get
    End Property

    Private Sub ApLineas_Enlazar(Celda As EditGridCellData, Defecto As Boolean) Handles ApLineas.Enlazar
        ' With Defecto the group is the first selected grid row, read late-bound. Otherwise it is
        ' the row behind the given cell. Both branches open the same editor with that group's id.
        If Defecto Then
            Dim grupo = gc.SelectedItems(0)
            Dim idGrupo As Integer = grupo.idGrupoEnumeracion
            Dim uc As New ucGrupoEnumeraciones()
            Dim dxwi As dxwInicio = Window.GetWindow(Me)
            ApCabLin.AbrirUcCL(uc, dxwi.grupodoc, Nothing, ApLineas.dcfg, ApLineas.dcn, 0, ApLineas.dsc, ApLineas.OtrosParametros, idGrupo, True, Nothing)
        Else
            Dim grupo As gruposenumeraciones = Celda.RowData.Row
            Dim uc As New ucGrupoEnumeraciones()
            Dim dxwi As dxwInicio = Window.GetWindow(Me)
            ApCabLin.AbrirUcCL(uc, dxwi.grupodoc, Nothing, ApLineas.dcfg, ApLineas.dcn, 0, ApLineas.dsc, ApLineas.OtrosParametros, grupo.idGrupoEnumeracion, True, Nothing)
        End If
    End Sub

    Public Sub EstableceDataContext(ByRef DataContext As Object) Implements IApLineas.EstableceDataContext
        ' First throws when no user has this id, and that error reaches the caller because it is
        ' outside the Try.
        Dim usuario = (From x In bd.usuarios Where x.idUsuario = dsc.idUsuario).First()
        Try
            Dim lista As List(Of gruposenumeraciones)
            ' ToUpper makes the comparison case-insensitive, so "Administradores" also matches.
            ' Users in that group see every row, and everyone else sees only rows whose Oculto is
            ' False.
            If usuario.gruposusuarios.Descripcion.ToUpper() = "ADMINISTRADORES" Then
                lista = (From g In bd.gruposenumeraciones).ToList()
            Else
                lista = (From g In bd.gruposenumeraciones Where g.Oculto = False).ToList()
            End If

            ' The same materialized list goes to the ByRef DataContext and to the grid, so both
            ' hold the same objects.
            DataContext = lista
            gc.ItemsSource = lista


        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Public ReadOnly Property NombreTablaBase As String Implements IApLineas.NombreTablaBase
        Get
            Return "gruposenumeraciones"
        End Get
    End Property

    Public Sub Nuevo() Implements IApLineas.Nuevo
        Dim uc As New ucGrupoEnumeraciones()
        Dim dxwi As dxwInicio = Window.GetWindow(Me)
        ' Passes Nothing where Enlazar passes the group id.
        ApCabLin.AbrirUcCL(uc, dxwi.grupodoc, Nothing, ApLineas.dcfg, ApLineas.dcn, 0, ApLineas.dsc, ApLineas.OtrosParametros, Nothing, True, Nothing)

    End Sub

    Public Sub EstableceApLin(ApLin As ApLineas) Implements IApLineas.EstableceApLin
        Me.ApLineas = ApLin
    End Sub

    Public Function ObtieneContexto(dcn As DatosConexionCliente) As ObjectContext Implements IApLineas.ObtieneContexto
        ' Only the first database in the connection data is used.
        bd = Utilidades.NuevaConexion(dcn.BasesDatos(0))
        Return bd
    End Function

    Public Function ObtienePermisos() As tsWPF.Permisos Implements IApLineas.ObtienePermisos
        Return Comun.ObtienePermisos(bd, "AP.GRUPOSENUMERACIONES", ApLineas.dsc.idUsuario)
    End Function

    Public Function ObtieneRejilla() As tsGridControl Implements IApLineas.ObtieneRejilla
        Return gc
    End Function

    Public Function ObtieneCampoIndice() As String Implements IApLineas.ObtieneCampoIndice
        ' Names the same property that Enlazar reads from the selected row.
        Return "idGrupoEnumeracion"
    End Function
End Class
