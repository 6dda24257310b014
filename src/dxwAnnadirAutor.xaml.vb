' Dialog for picking authors that opens with the already linked ones preselected. The caller
' passes the data context and the existing author ids. On load every author is listed in
' OrdenListado order, and rows matching those ids are selected. Accept replaces la with the
' selected rows for the caller to read once DialogResult is True.
Imports DevExpress
Imports DevExpress.Xpf.Core
Imports System.Windows
Imports DevExpress.Xpf.Grid

Public Class dxwAnnadirAutor
    Friend la As List(Of bdMiroLia.autores)
    Friend _existentes As List(Of Integer?)
    Friend _bd As bdMiroLia.miroliaEntities

    Private Sub btAceptar_Click(sender As Object, e As RoutedEventArgs)
        la = gc.SelectedItems.Cast(Of bdMiroLia.autores).ToList
        Me.DialogResult = True
        Me.Close()
    End Sub

    Private Sub btCancelar_Click(sender As Object, e As RoutedEventArgs)
        Me.DialogResult = False
        Me.Close()
    End Sub

    Private Sub dxwAnnadirAutor_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Try
            la = _bd.autores.OrderBy(Function(x) x.OrdenListado).ToList
            gc.ItemsSource = la
            Dim indice As Integer
            For Each item As bdMiroLia.autores In la
                If _existentes.Any(Function(x) x = item.idAutores) Then
                    ' The list position is turned into a grid row handle because the grid's row
                    ' order can differ from the list order.
                    gc.SelectItem(gc.GetRowHandleByListIndex(indice))
                End If
                indice += 1
            Next
        Catch ex As Exception
            DXMessageBox.Show(ex.Message, "Error")
        Finally
            Try
                DXSplashScreen.Close()
            Catch
            End Try
        End Try
    End Sub

    Public Sub New(bd As bdMiroLia.miroliaEntities, Existentes As List(Of Integer?))
        InitializeComponent()
        _bd = bd
        _existentes = Existentes
    End Sub
End Class
