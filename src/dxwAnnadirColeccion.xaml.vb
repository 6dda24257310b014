' Dialog for choosing collections, built the same way as the author picker. The constructor stores
' the data context, the already linked ids and a parent code. On load every collection except the
' one whose Codigo equals that code is listed by Descripcion, and already linked collections are
' preselected. After Accept, lc holds only the selected rows.
Imports DevExpress
Imports DevExpress.Xpf.Core
Imports System.Windows
Imports DevExpress.Xpf.Grid

Public Class dxwAnnadirColeccion
    Friend lc As List(Of bdMiroLia.colecciones)
    Friend _existentes As List(Of Integer?)
    Friend _bd As bdMiroLia.miroliaEntities
    Friend _CodigoPadre As String

    Private Sub btAceptar_Click(sender As Object, e As RoutedEventArgs)
        lc = gc.SelectedItems.Cast(Of bdMiroLia.colecciones).ToList
        Me.DialogResult = True
        Me.Close()
    End Sub

    Private Sub btCancelar_Click(sender As Object, e As RoutedEventArgs)
        Me.DialogResult = False
        Me.Close()
    End Sub

    Private Sub dxwAnnadirColeccion_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Try
            lc = _bd.colecciones.Where(Function(x) x.Codigo <> _CodigoPadre).OrderBy(Function(x) x.Descripcion).ToList
            gc.ItemsSource = lc
            Dim indice As Integer
            For Each item As bdMiroLia.colecciones In lc
                If _existentes.Any(Function(x) x = item.idColeccion) Then
                    gc.SelectItem(gc.GetRowHandleByListIndex(indice))
                End If
                indice += 1
            Next
        Catch ex As Exception
            DXMessageBox.Show(ex.Message, "Error")
        Finally
            Try
                ' The splash screen is closed even when loading fails, and any exception from
                ' closing it is swallowed so it cannot hide the load outcome.
                DXSplashScreen.Close()
            Catch
            End Try
        End Try
    End Sub

    Public Sub New(bd As bdMiroLia.miroliaEntities, Existentes As List(Of Integer?), CodigoPadre As String)
        InitializeComponent()
        _bd = bd
        _existentes = Existentes
        _CodigoPadre = CodigoPadre
    End Sub
End Class
