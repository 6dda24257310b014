Imports System.Data.Objects
Imports tsWPF
Imports System.Data.Objects.DataClasses
Imports bdMiroLia
Imports tsl5.Datos
Imports System.Data.Objects.SqlClient
Imports DevExpress.Xpf.Bars
Imports DevExpress.Xpf.Grid
Imports DevExpress.Xpf.Editors
Imports tsl5.crypt


Partial Public Class ucAutores
implements IApLineas
    Public ReadOnly Property Titulo As String Implements IApLineas.Titulo
        Get
            Return "Autores"
        End Get
    End Property
    Dim bd As miroliaEntities


#Region "ApLineas"
    Dim WithEvents ApLineas As ApLineas


    ''' <summary>
    ''' Opens the author under the clicked row in a ucAutor editor, passing reg.idAutores as the
    ''' record key. The window that hosts this control must be a dxwInicio, or the CType cast throws
    ''' InvalidCastException.
    ''' </summary>
    Private Sub ApLineas_Enlazar(ByVal Celda As DevExpress.Xpf.Grid.EditGridCellData, ByVal Defecto As Boolean) Handles ApLineas.Enlazar
        Dim reg As autores
        reg = Celda.RowData.Row
        Dim ucAutor = New ucAutor
        Dim contenedor = Window.GetWindow(Me)
        ApCabLin.AbrirUcCL(ucAutor, CType(contenedor, dxwInicio).grupodoc, Nothing, ApLineas.dcfg, ApLineas.dcn, 0, ApLineas.dsc, ApLineas.OtrosParametros, reg.idAutores, True, Nothing)
    End Sub

    ''' <summary>
    ''' Loads every author, sorted by OrdenListado, into one list and assigns it to both the ByRef
    ''' DataContext and the grid. bd must first be set by ObtieneContexto; otherwise the query fails
    ''' and only the exception message is shown.
    ''' </summary>
    Public Sub EstableceDataContext(ByRef DataContext As Object) Implements IApLineas.EstableceDataContext
        Try
            Dim l As List(Of autores)
            l = (From d In bd.autores
               Order By d.OrdenListado).ToList
            DataContext = l
            gc.ItemsSource = l
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Public ReadOnly Property NombreTablaBase As String Implements IApLineas.NombreTablaBase
        Get
            Return "autores"
        End Get
    End Property

    ''' <summary>
    ''' Follows the same path as ApLineas_Enlazar but passes Nothing as the key, so ucAutor opens
    ''' without an existing author.
    ''' </summary>
    Public Sub Nuevo() Implements IApLineas.Nuevo
        Dim ucAutor = New ucAutor
        Dim contenedor = Window.GetWindow(Me)
        ApCabLin.AbrirUcCL(ucAutor, CType(contenedor, dxwInicio).grupodoc, Nothing, ApLineas.dcfg, ApLineas.dcn, 0, ApLineas.dsc, ApLineas.OtrosParametros, Nothing, True, Nothing)
    End Sub

    Public Sub EstableceApLin(ByVal ApLin As ApLineas) Implements IApLineas.EstableceApLin
        Me.ApLineas = ApLin
    End Sub

#End Region


    ''' <summary>
    ''' Opens a new context on the first database of the connection and keeps it in bd, which
    ''' EstableceDataContext and ObtienePermisos then query.
    ''' </summary>
    Public Function ObtieneContexto(ByVal dcn As tsl5.Datos.DatosConexionCliente) As System.Data.Objects.ObjectContext Implements IApLineas.ObtieneContexto
        bd = Utilidades.NuevaConexion(dcn.BasesDatos(0))
        Return bd
    End Function

    ''' <summary>
    ''' Looks up rights under the key "AP.AUTORES" for the current user, so both bd and ApLineas
    ''' must already be set.
    ''' </summary>
    Public Function ObtienePermisos() As tsWPF.Permisos Implements IApLineas.ObtienePermisos
        Return Comun.ObtienePermisos(bd, "AP.AUTORES", ApLineas.dsc.idUsuario)

    End Function

    Public Function ObtieneRejilla() As tsWPF.tsGridControl Implements IApLineas.ObtieneRejilla
        Return gc
    End Function

    ''' <summary>
    ''' The key field name matches the idAutores value that ApLineas_Enlazar passes to the editor.
    ''' </summary>
    Public Function ObtieneCampoIndice() As String Implements IApLineas.ObtieneCampoIndice
        Return "idAutores"
    End Function
End Class
