' Lists every evento row in a grid and opens a ucEvento editor for either a new row or the
' selected one. The host first hands over the ApLineas helper through EstableceApLin and a
' connection through ObtieneContexto, which creates bd. EstableceDataContext, ObtienePermisos,
' Nuevo and the Enlazar handler all depend on those two fields. Both editors open through
' ApCabLin.AbrirUcCL with the same helper settings and differ only in the index value passed.
Imports System.Windows
Imports DevExpress.Xpf.Grid
Imports tsWPF

Partial Public Class ucEventos
    Implements IApLineas
    ''' <summary>
    ''' Entity context created in ObtieneContexto; it is Nothing until then.
    ''' </summary>
    Private bd As bdMiroLia.miroliaEntities

#Region "Propiedades Públicas"
    Public ReadOnly Property Titulo As String Implements IApLineas.Titulo
        Get
            Return "Eventos"
        End Get
    End Property
#End Region

#Region "Propiedades locales"
    Private WithEvents ApLineas As tsWPF.ApLineas
#End Region

#Region "Metodos privados"
    Private Sub ApLineas_Enlazar(Celda As EditGridCellData, Defecto As Boolean) Handles ApLineas.Enlazar
        Dim evento As bdMiroLia.eventos = Celda.RowData.Row
        Dim ventana As New ucEvento
        ' The containing window is assigned to dxwInicio, so hosting this control in another
        ' window type raises a cast error here.
        Dim dxw As dxwInicio = Window.GetWindow(Me)
        ' The row's idEventos goes where Nuevo passes Nothing.
        tsWPF.ApCabLin.AbrirUcCL(ventana, dxw.grupodoc, Nothing, ApLineas.dcfg, ApLineas.dcn, 0, ApLineas.dsc, ApLineas.OtrosParametros, evento.idEventos, True, Nothing)
    End Sub
#End Region

#Region "Metodos públicos generales"
    Public Sub EstableceDataContext(ByRef DataContext As Object) Implements IApLineas.EstableceDataContext
        Try
            ' ToList runs the query once, so the caller's ByRef DataContext and the grid share one
            ' list. Any failure, such as bd still being Nothing, is only shown in a message box.
            Dim l = (From a In bd.eventos Select a).ToList
            DataContext = l
            gc.ItemsSource = l
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ReadOnly Property NombreTablaBase As String Implements IApLineas.NombreTablaBase
        Get
            Return "eventos"
        End Get
    End Property

    Public Sub Nuevo() Implements IApLineas.Nuevo
        Dim ventana As New ucEvento
        Dim dxw As dxwInicio = Window.GetWindow(Me)
        tsWPF.ApCabLin.AbrirUcCL(ventana, dxw.grupodoc, Nothing, ApLineas.dcfg, ApLineas.dcn, 0, ApLineas.dsc, ApLineas.OtrosParametros, Nothing, True, Nothing)
    End Sub

    Public Sub EstableceApLin(ApLin As tsWPF.ApLineas) Implements IApLineas.EstableceApLin
        ApLineas = ApLin
    End Sub

    Public Function ObtieneContexto(dcn As tsl5.Datos.DatosConexionCliente) As System.Data.Objects.ObjectContext Implements IApLineas.ObtieneContexto

        bd = bdMiroLia.Utilidades.NuevaConexion(dcn.BasesDatos(0))

        Return bd
    End Function

    Public Function ObtienePermisos() As tsWPF.Permisos Implements IApLineas.ObtienePermisos
        Return Comun.ObtienePermisos(bd, "AP.EVENTOS", ApLineas.dsc.idUsuario)
    End Function

    Public Function ObtieneRejilla() As tsWPF.tsGridControl Implements IApLineas.ObtieneRejilla
        Return gc
    End Function
    Public Function ObtieneCampoIndice() As String Implements IApLineas.ObtieneCampoIndice
        Return "idEventos"
    End Function

#End Region
End Class
