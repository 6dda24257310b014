' A selection dialog that loads every obras row from the given context, sorted by author listing
' order then original title, shows them in grid gc and preselects those whose idObras appears in
' the existing list; after Aceptar, lo holds only the selected rows and DialogResult is True.
Imports bdMiroLia
Imports System.Data.Entity

Public Class dxwAnnadirObra

    ''' <summary>
    ''' Holds every loaded obra while the dialog is open and is replaced by the selection on accept.
    ''' </summary>
    Friend lo As List(Of obras)
    Friend _existentes As List(Of Integer?)
    Friend _bd As miroliaEntities


    Private Sub btAceptar_Click(sender As Object, e As RoutedEventArgs)
        lo = gc.SelectedItems.Cast(Of obras)().ToList
        Me.DialogResult = True
        Me.Close()
    End Sub

    Private Sub btCancelar_Click(sender As Object, e As RoutedEventArgs)
        Me.DialogResult = False
        Me.Close()
    End Sub

    Private Sub dxwAnnadirObra_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        Try
            lo = (From o As obras In _bd.obras Order By o.autores.OrdenListado, o.TituloOriginal).ToList


            gc.ItemsSource = lo

            ' i tracks each item's list position, so the matching grid row handle can be found.
            Dim i As Integer
            For Each ob In lo
                If _existentes.Any(Function(x) x = ob.idObras) Then
                    Dim h As Integer = gc.GetRowHandleByListIndex(i)
                    gc.SelectItem(h)
                End If
                i += 1

            Next

        Catch ex As Exception
            DevExpress.Xpf.Core.DXMessageBox.Show(ex.Message, "Error")
        Finally
            ' Any exception from closing the splash screen is swallowed.
            Try
                DevExpress.Xpf.Core.DXSplashScreen.Close()
            Catch
            End Try
        End Try

    End Sub


    Public Sub New(bd As miroliaEntities, Existentes As List(Of Integer?))

        ' La llamada a InitializeComponent es exigida por el Diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().

        _bd = bd
        _existentes = Existentes
    End Sub
End Class
