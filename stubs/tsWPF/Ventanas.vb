' Working replacement for the maker's tsWPF windows: the login dialog, the splash screen and the rich-text editor.
Imports System.Text
Imports System.Text.RegularExpressions
Imports DevExpress.XtraRichEdit

''' <summary>Login dialog: user and password; Cancelar stays True unless OK was pressed.</summary>
Public Class dxwIdentificacion
    Inherits DXWindow
    Public teUsuario As New TextEdit With {.EditValue = "", .Margin = New Thickness(4)}
    Public pbeContrasenna As New PasswordBoxEdit With {.EditValue = "", .Margin = New Thickness(4)}
    Public Property Cancelar As Boolean = True

    Public Sub New()
        Title = "Identificación"
        Width = 340
        SizeToContent = SizeToContent.Height
        ResizeMode = ResizeMode.NoResize
        WindowStartupLocation = WindowStartupLocation.CenterScreen
        Dim rejilla As New Grid With {.Margin = New Thickness(8)}
        rejilla.ColumnDefinitions.Add(New ColumnDefinition With {.Width = GridLength.Auto})
        rejilla.ColumnDefinitions.Add(New ColumnDefinition)
        For i = 0 To 2
            rejilla.RowDefinitions.Add(New RowDefinition With {.Height = GridLength.Auto})
        Next
        Coloca(rejilla, New Label With {.Content = "Usuario"}, 0, 0)
        Coloca(rejilla, teUsuario, 0, 1)
        Coloca(rejilla, New Label With {.Content = "Contraseña"}, 1, 0)
        Coloca(rejilla, pbeContrasenna, 1, 1)
        Dim botones As New StackPanel With {.Orientation = Orientation.Horizontal, .HorizontalAlignment = HorizontalAlignment.Right}
        Dim aceptar As New Button With {.Content = "Aceptar", .IsDefault = True, .Width = 80, .Margin = New Thickness(4)}
        Dim cancelarBoton As New Button With {.Content = "Cancelar", .IsCancel = True, .Width = 80, .Margin = New Thickness(4)}
        AddHandler aceptar.Click, Sub()
                                      Cancelar = False
                                      Close()
                                  End Sub
        botones.Children.Add(aceptar)
        botones.Children.Add(cancelarBoton)
        Coloca(rejilla, botones, 2, 1)
        Content = rejilla
        AddHandler Loaded, Sub() teUsuario.MoveFocus(New TraversalRequest(FocusNavigationDirection.First))
    End Sub

    Private Shared Sub Coloca(rejilla As Grid, elemento As UIElement, fila As Integer, columna As Integer)
        Grid.SetRow(elemento, fila)
        Grid.SetColumn(elemento, columna)
        rejilla.Children.Add(elemento)
    End Sub
End Class

''' <summary>Splash window showing its DataContext (the state text).</summary>
Public Class SplashScreenJalberen
    Inherits Window

    Public Sub New()
        WindowStyle = WindowStyle.None
        ResizeMode = ResizeMode.NoResize
        ShowInTaskbar = False
        Topmost = True
        SizeToContent = SizeToContent.WidthAndHeight
        WindowStartupLocation = WindowStartupLocation.CenterScreen
        Dim texto As New TextBlock With {.Margin = New Thickness(24), .MinWidth = 260, .FontSize = 14}
        texto.SetBinding(TextBlock.TextProperty, New Binding())
        Content = New Border With {.BorderThickness = New Thickness(1), .BorderBrush = Brushes.Gray, .Child = texto}
    End Sub
End Class

''' <summary>Rich-text editor: loads RTF (or an HTML's text) and hands (rtf, html) streams to guardar on save.</summary>
Public Class dxwEditor
    Inherits DXWindow
    Private ReadOnly editor As New RichTextBox With {.VerticalScrollBarVisibility = ScrollBarVisibility.Auto, .AcceptsTab = True}
    Private ReadOnly guardar As Action(Of MemoryStream, MemoryStream)

    Public Sub New(contenido As MemoryStream, formatoEntrada As DocumentFormat, formatoSalida As DocumentFormat, guardar As Action(Of MemoryStream, MemoryStream), Optional opciones As Object = Nothing)
        Me.guardar = guardar
        Title = "Editor"
        Width = 800
        Height = 600
        WindowStartupLocation = WindowStartupLocation.CenterScreen
        If contenido IsNot Nothing Then
            If formatoEntrada = DocumentFormat.Html Then
                editor.Document.Blocks.Clear()
                For Each linea In TextoDeHtml(Encoding.UTF8.GetString(contenido.ToArray())).Split({vbCrLf, vbLf}, StringSplitOptions.None)
                    editor.Document.Blocks.Add(New Paragraph(New Run(linea)))
                Next
            Else
                Dim rango As New TextRange(editor.Document.ContentStart, editor.Document.ContentEnd)
                rango.Load(contenido, DataFormats.Rtf)
            End If
        End If
        Dim barra As New ToolBar
        Dim btGuardar As New Button With {.Content = "Guardar"}
        Dim btCerrar As New Button With {.Content = "Cerrar"}
        AddHandler btGuardar.Click, AddressOf Guarda
        AddHandler btCerrar.Click, Sub() Close()
        barra.Items.Add(btGuardar)
        barra.Items.Add(btCerrar)
        Dim panel As New DockPanel
        DockPanel.SetDock(barra, Dock.Top)
        panel.Children.Add(barra)
        panel.Children.Add(editor)
        Content = panel
    End Sub

    Private Shared Function TextoDeHtml(html As String) As String
        Dim texto = Regex.Replace(html, "<(script|style|head)[^>]*>.*?</\1>", "", RegexOptions.Singleline Or RegexOptions.IgnoreCase)
        texto = Regex.Replace(texto, "\s*[\r\n]+\s*", " ")
        texto = Regex.Replace(texto, "<(br|/p|/div|/h\d|/li)[^>]*>", vbLf, RegexOptions.IgnoreCase)
        texto = Regex.Replace(texto, "<[^>]+>", "")
        Return Net.WebUtility.HtmlDecode(texto).Trim()
    End Function

    Private Sub Guarda(sender As Object, e As RoutedEventArgs)
        Dim rtf As New MemoryStream
        Dim rango As New TextRange(editor.Document.ContentStart, editor.Document.ContentEnd)
        rango.Save(rtf, DataFormats.Rtf)
        ' The HTML is made from the saved RTF, so it keeps its formatting (bold, italics, ...).
        Dim html = "<html><head><meta charset=""utf-8""></head><body>" & RtfPipe.Rtf.ToHtml(New MemoryStream(rtf.ToArray())) & "</body></html>"
        guardar(rtf, New MemoryStream(Encoding.UTF8.GetBytes(html)))
    End Sub
End Class
