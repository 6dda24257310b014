' Lists user groups in the grid and opens the ucGrupoUsuarios editor, either for the selected
' group or empty for a new one. ApLineas drives the control through IApLineas: it passes itself in
' through EstableceApLin and gets the context from ObtieneContexto. It then loads rows with
' EstableceDataContext and raises Enlazar to open a row. ObtieneContexto must run before
' EstableceDataContext and ObtienePermisos, which both read through bd.
Imports System.Data.Objects
Imports tsl5.Datos
Imports bdMiroLia.gruposusuarios
Imports System.Data.Objects.SqlClient
Imports bdMiroLia
Imports tsWPF
Imports DevExpress.Xpf.Grid
Imports System.Windows

Public Class ucGruposUsuarios
    Implements IApLineas
    Dim bd As miroliaEntities
    WithEvents ApLineas As ApLineas

    Public ReadOnly Property Titulo As String Implements IApLineas.Titulo
        Get
            Return "Grupos Usuarios"
        End Get
    End Property


    Public Sub EstableceDataContext(ByRef DataContext As Object) Implements IApLineas.EstableceDataContext
        Try
            ' Every group is shown, with no filter. The query is not turned into a list, so the
            ' grid and DataContext both receive the query itself, which runs through bd when it is
            ' enumerated.
            Dim lista = From g In bd.gruposusuarios Select g

            DataContext = lista
            gc.ItemsSource = lista

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Public ReadOnly Property NombreTablaBase As String Implements IApLineas.NombreTablaBase
        Get
            Return "gruposusuarios"
        End Get
    End Property

    Public Sub Nuevo() Implements IApLineas.Nuevo
        Dim uc As New ucGrupoUsuarios()
        Dim dxwi As dxwInicio = Window.GetWindow(Me)
        ' Passes Nothing where Enlazar passes the group id.
        ApCabLin.AbrirUcCL(uc, dxwi.grupodoc, Nothing, ApLineas.dcfg, ApLineas.dcn, 0, ApLineas.dsc, ApLineas.OtrosParametros, Nothing, True, Nothing)
    End Sub

    Public Sub EstableceApLin(ApLin As ApLineas) Implements IApLineas.EstableceApLin
        Me.ApLineas = ApLin
    End Sub
    Public Function ObtieneContexto(dcn As DatosConexionCliente) As ObjectContext Implements IApLineas.ObtieneContexto
        bd = Utilidades.NuevaConexion(dcn.BasesDatos(0))
        Return bd
    End Function

    Public Function ObtienePermisos() As tsWPF.Permisos Implements IApLineas.ObtienePermisos
        ' Permission key checked for the current user through bd.
        Return Comun.ObtienePermisos(bd, "AP.GRUPOSUSUARIOS", ApLineas.dsc.idUsuario)
    End Function

    Public Function ObtieneRejilla() As tsGridControl Implements IApLineas.ObtieneRejilla
        Return gc
    End Function

    Private Sub ApLineas_Enlazar(Celda As EditGridCellData, Defecto As Boolean) Handles ApLineas.Enlazar
        ' Celda and Defecto are not used. The group is always the first selected grid row, and its
        ' idGrupo is read late-bound.
        Dim grupo = gc.SelectedItems(0)
        Dim idGrupo As Integer = grupo.idGrupo
        Dim uc As New ucGrupoUsuarios()
        Dim dxwi As dxwInicio = Window.GetWindow(Me)
        ApCabLin.AbrirUcCL(uc, dxwi.grupodoc, Nothing, ApLineas.dcfg, ApLineas.dcn, 0, ApLineas.dsc, ApLineas.OtrosParametros, idGrupo, True, Nothing)
    End Sub

    Public Function ObtieneCampoIndice() As String Implements IApLineas.ObtieneCampoIndice
        ' Names the same property that Enlazar reads from the selected row.
        Return "idGrupo"
    End Function
End Class
