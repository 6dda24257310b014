' Lists the "obras" records in a grid and opens each one in a ucObra detail view, under a host
' that drives it through the IApLineas members. The host must call EstableceApLin and
' ObtieneContexto first. EstableceDataContext and ObtienePermisos read the context that
' ObtieneContexto stores. Enlazar and Nuevo pass the host's connection and session data to
' ApCabLin.AbrirUcCL.
Imports System.Data
Imports System.Data.Entity
Imports bdMiroLia
Imports tsWPF
Imports System.Windows
Imports System.Windows.Controls
Imports System.Linq

Partial Public Class ucObras
	Implements IApLineas
	''' <summary>
	''' Stays Nothing until ObtieneContexto assigns it.
	''' </summary>
	Private bd As miroliaEntities
	''' <summary>
	''' Declared WithEvents so ApLineas_Enlazar receives its Enlazar event.
	''' </summary>
	Private WithEvents ApLineas As ApLineas

	ReadOnly Property Titulo() As String Implements IApLineas.Titulo
		Get
			Return "Obras"
		End Get
	End Property

	Private Sub ApLineas_Enlazar(Celda As DevExpress.Xpf.Grid.EditGridCellData, Defecto As Boolean) Handles ApLineas.Enlazar
		' Defecto takes the id from the first selected grid row, which must exist; otherwise it
		' takes the id from the row behind the clicked cell.
		If Defecto Then
			Dim idObra As Integer = gc.SelectedItems(0).idObras
			Dim vista As New ucObra
			Dim DialogoBase As dxwInicio = Window.GetWindow(Me)
			ApCabLin.AbrirUcCL(vista, DialogoBase.grupodoc, , ApLineas.dcfg, ApLineas.dcn, , ApLineas.dsc, ApLineas.OtrosParametros, idObra)
		Else
			Dim row As obras = Celda.RowData.Row
			Dim vista As New ucObra
			Dim DialogoBase As dxwInicio = Window.GetWindow(Me)
			ApCabLin.AbrirUcCL(vista, DialogoBase.grupodoc, , ApLineas.dcfg, ApLineas.dcn, , ApLineas.dsc, ApLineas.OtrosParametros, row.idObras)
		End If
	End Sub
	ReadOnly Property NombreTablaBase() As String Implements IApLineas.NombreTablaBase
		Get
			Return "obras"
		End Get
	End Property

	Sub EstableceDataContext(ByRef DataContext As Object) Implements IApLineas.EstableceDataContext
		Try
			' ToList loads the rows once, so DataContext, passed ByRef to the caller, and the grid
			' share one list.
			Dim lst = bd.obras.OrderBy(Function(o) o.autores.OrdenListado).ThenBy(Function(o) o.TituloOriginal).ToList
			DataContext = lst
			gc.ItemsSource = lst
		Catch ex As Exception
			' On failure DataContext keeps its earlier value.
			MsgBox(ex.Message)
		End Try
	End Sub

	Sub Nuevo() Implements IApLineas.Nuevo
		Dim vista As New ucObra
		Dim DialogoBase As dxwInicio = Window.GetWindow(Me)
		' Passes no id, so the view opens for a new record.
		ApCabLin.AbrirUcCL(vista, DialogoBase.grupodoc, , ApLineas.dcfg, ApLineas.dcn, , ApLineas.dsc, ApLineas.OtrosParametros)
	End Sub

	Sub EstableceApLin(ApLin As ApLineas) Implements IApLineas.EstableceApLin
		ApLineas = ApLin
	End Sub

	Function ObtieneContexto(dcn As tsl5.Datos.DatosConexionCliente) As System.Data.Objects.ObjectContext Implements tsWPF.IApLineas.ObtieneContexto
		' Only the first database of the connection is used.
		bd = bdMiroLia.Utilidades.NuevaConexion(dcn.BasesDatos(0))
		Return bd
	End Function

	Function ObtienePermisos() As tsWPF.Permisos Implements tsWPF.IApLineas.ObtienePermisos
		Return Comun.ObtienePermisos(bd, "AP.OBRAS", ApLineas.dsc.idUsuario)
	End Function


	Function ObtieneRejilla() As tsGridControl Implements IApLineas.ObtieneRejilla
		Return gc
	End Function

	''' <summary>
	''' Matches the idObras property that Enlazar reads.
	''' </summary>
	Function ObtieneCampoIndice() As String Implements IApLineas.ObtieneCampoIndice
		Return "idObras"
	End Function

End Class
