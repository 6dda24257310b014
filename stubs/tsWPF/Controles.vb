' Working replacement for the maker's tsWPF controls (tsGridControl, tsLayoutItem, TableView) and the document bar of its screens.

Public Class tsGridControl
    Inherits GridControl
    Public Property LineaTipo As String
    Public Property ConfiguracionDefecto As Boolean
    Public Property IsMultiSelect As Boolean
    Public Property ShowEditIcons As Boolean
    Public Property ShowViewIcons As Boolean
End Class

Public Class TableView
    Inherits DevExpress.Xpf.Grid.TableView
End Class

''' <summary>A layout item that binds its editor to FieldName and tells the validation which field it edits.</summary>
Public Class tsLayoutItem
    Inherits DevExpress.Xpf.LayoutControl.LayoutItem

    Private _fieldName As String
    Public Property IsRequired As Boolean

    Public Property FieldName As String
        Get
            Return _fieldName
        End Get
        Set(value As String)
            _fieldName = value
            EnlazaEditor()
        End Set
    End Property

    Public ReadOnly Property PropiedadesTS As PropiedadesTS
        Get
            Dim campo = FieldName
            Dim editor = TryCast(Content, BaseEdit)
            If String.IsNullOrEmpty(campo) AndAlso editor IsNot Nothing Then
                Dim b = BindingOperations.GetBinding(editor, BaseEdit.EditValueProperty)
                If b IsNot Nothing AndAlso b.Path IsNot Nothing Then campo = b.Path.Path
            End If
            Return New PropiedadesTS With {.NombreCampo = If(campo, "")}
        End Get
    End Property

    Protected Overrides Sub OnContentChanged(oldContent As Object, newContent As Object)
        MyBase.OnContentChanged(oldContent, newContent)
        EnlazaEditor()
    End Sub

    Private Sub EnlazaEditor()
        Dim editor = TryCast(Content, BaseEdit)
        If editor IsNot Nothing AndAlso Not String.IsNullOrEmpty(_fieldName) Then
            editor.SetBinding(BaseEdit.EditValueProperty, New Binding(_fieldName))
        End If
    End Sub

    ' Attached values set on editors placed straight in a layout group.
    Public Shared ReadOnly IsEssentialProperty As DependencyProperty = DependencyProperty.RegisterAttached("IsEssential", GetType(Boolean), GetType(tsLayoutItem))
    Public Shared ReadOnly LabelAdjuntaProperty As DependencyProperty = DependencyProperty.RegisterAttached("Label", GetType(String), GetType(tsLayoutItem),
        New PropertyMetadata(Nothing, Sub(d, e) AddHandler CType(d, FrameworkElement).Loaded, AddressOf ColocaEnItem))
    Public Shared ReadOnly WidthAdjuntaProperty As DependencyProperty = DependencyProperty.RegisterAttached("Width", GetType(String), GetType(tsLayoutItem))

    Public Shared Function GetIsEssential(d As DependencyObject) As Boolean
        Return CBool(d.GetValue(IsEssentialProperty))
    End Function
    Public Shared Sub SetIsEssential(d As DependencyObject, value As Boolean)
        d.SetValue(IsEssentialProperty, value)
    End Sub
    Public Shared Function GetLabel(d As DependencyObject) As String
        Return CStr(d.GetValue(LabelAdjuntaProperty))
    End Function
    Public Shared Sub SetLabel(d As DependencyObject, value As String)
        d.SetValue(LabelAdjuntaProperty, value)
    End Sub
    ''' <summary>An editor of a layout group labelled with the attached Label takes its place inside a tsLayoutItem, which draws the label.</summary>
    Private Shared Sub ColocaEnItem(sender As Object, e As RoutedEventArgs)
        Dim editor = CType(sender, FrameworkElement)
        RemoveHandler editor.Loaded, AddressOf ColocaEnItem
        Dim grupo = ItemsControl.ItemsControlFromItemContainer(editor)
        If grupo Is Nothing Then Return
        Dim i = grupo.Items.IndexOf(editor)
        grupo.Items.RemoveAt(i)
        grupo.Items.Insert(i, New tsLayoutItem With {.Label = GetLabel(editor), .Content = editor})
    End Sub
    Public Shared Function GetWidth(d As DependencyObject) As String
        Return CStr(d.GetValue(WidthAdjuntaProperty))
    End Function
    Public Shared Sub SetWidth(d As DependencyObject, value As String)
        d.SetValue(WidthAdjuntaProperty, value)
    End Sub
End Class

''' <summary>The content of a document: a bar of buttons and the action combo above the screen.</summary>
Public Class ContenedorDocumento
    Inherits DockPanel
    Public ReadOnly cbAcciones As New ComboBoxEditSettings With {.DisplayMember = "Descripcion", .ValueMember = "idAccion"}
    Public ReadOnly beAcciones As New BarEditItem With {.Width = 300}
    Private ReadOnly barra As New ToolBar

    Public Sub New(pantalla As UIElement)
        beAcciones.EditSettings = cbAcciones
        DockPanel.SetDock(barra, Dock.Top)
        Children.Add(barra)
        Children.Add(pantalla)
    End Sub

    Friend Function Boton(texto As String, pulsado As RoutedEventHandler) As Button
        Dim b As New Button With {.Content = texto, .Margin = New Thickness(2), .Padding = New Thickness(8, 2, 8, 2)}
        AddHandler b.Click, pulsado
        barra.Items.Add(b)
        Return b
    End Function

    Friend Sub Acciones(ejecutar As RoutedEventHandler)
        barra.Items.Add(New Separator)
        barra.Items.Add(beAcciones)
        Boton("Ejecutar", ejecutar)
    End Sub
End Class

''' <summary>Documents of the main window's DocumentGroup and small shared routines.</summary>
Friend Module Documentos
    Function Abre(grupo As DocumentGroup, c As ContenedorDocumento, titulo As String) As TabItem
        Dim tab As New TabItem With {.Header = titulo, .Content = c}
        c.Boton("Cerrar", Sub() Cierra(tab))
        grupo.Items.Add(tab)
        grupo.SelectedItem = tab
        Return tab
    End Function

    Sub Cierra(tab As TabItem)
        Dim grupo = If(tab Is Nothing, Nothing, ItemsControl.ItemsControlFromItemContainer(tab))
        If grupo IsNot Nothing Then grupo.Items.Remove(tab)
    End Sub

    Sub Aviso(ex As Exception)
        Dim texto = ex.Message
        Dim interna = ex.InnerException
        While interna IsNot Nothing
            texto &= vbCrLf & interna.Message
            interna = interna.InnerException
        End While
        DXMessageBox.Show(texto, "Error")
    End Sub

    ''' <summary>Every element below raiz in the logical tree.</summary>
    Iterator Function Descendientes(raiz As DependencyObject) As IEnumerable(Of DependencyObject)
        For Each hijo In LogicalTreeHelper.GetChildren(raiz).OfType(Of DependencyObject)()
            Yield hijo
            For Each d In Descendientes(hijo)
                Yield d
            Next
        Next
    End Function

    ''' <summary>True when the mouse event happened on a cell of a grid.</summary>
    Function EsCelda(e As MouseButtonEventArgs) As Boolean
        Dim d = TryCast(e.OriginalSource, DependencyObject)
        While d IsNot Nothing AndAlso Not TypeOf d Is DataGridCell
            d = If(TypeOf d Is Visual, VisualTreeHelper.GetParent(d), LogicalTreeHelper.GetParent(d))
        End While
        Return d IsNot Nothing
    End Function
End Module
