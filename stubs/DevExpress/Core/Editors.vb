' Plain stand-in for the DevExpress WPF v14.2 editors (TextEdit, PasswordBoxEdit, DateEdit, CheckEdit, ComboBoxEdit, ImageEdit) and ComboBoxEditSettings.
Imports System.IO
Imports System.Windows.Media.Imaging

Namespace DevExpress.Xpf.Editors
    Public Class ValidationEventArgs
        Inherits EventArgs
        Public Property Value As Object
        Public Property IsValid As Boolean = True
    End Class

    Public Enum EditorPlacement
        None
        EditBox
        Popup
    End Enum

    Public Enum PopupSizeMode
        Normal
        AlignToEditValue
    End Enum

    ''' <summary>An editor: hosts one WPF control that shows and edits EditValue. When the user has changed the
    ''' value and focus leaves, Validate is raised; a value a handler rejects is framed in red.</summary>
    Public MustInherit Class BaseEdit
        Inherits Control

        Public Shared ReadOnly EditValueProperty As DependencyProperty = DependencyProperty.Register("EditValue", GetType(Object), GetType(BaseEdit),
            New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, Sub(d, e) CType(d, BaseEdit).CambiaValor(e.NewValue)))

        Public Event Validate(sender As Object, e As ValidationEventArgs)

        Private interno As FrameworkElement
        Private cambiado, soloLectura As Boolean
        Private mostrarEditor As Boolean = True

        Protected Sub New()
            Focusable = False
            OverridesDefaultStyle = True
        End Sub

        Public Property EditValue As Object
            Get
                Return GetValue(EditValueProperty)
            End Get
            Set(value As Object)
                SetValue(EditValueProperty, value)
            End Set
        End Property

        Public Property IsReadOnly As Boolean
            Get
                Return soloLectura
            End Get
            Set(value As Boolean)
                soloLectura = value
                AplicaSoloLectura()
            End Set
        End Property

        ''' <summary>False makes the editor read-only.</summary>
        Public Property ShowEditor As Boolean
            Get
                Return mostrarEditor
            End Get
            Set(value As Boolean)
                mostrarEditor = value
                AplicaSoloLectura()
            End Set
        End Property

        ''' <summary>
        ''' Stored but never read here; in DevExpress it shows or hides the editor's default button.
        ''' </summary>
        Public Property AllowDefaultButton As Boolean = True

        ''' <summary>Makes control the editor's only visual child.</summary>
        Protected Sub Hospeda(control As FrameworkElement)
            If interno IsNot Nothing Then RemoveVisualChild(interno)
            interno = control
            AddVisualChild(control)
            AplicaSoloLectura()
            InvalidateMeasure()
        End Sub

        Protected Overrides ReadOnly Property VisualChildrenCount As Integer
            Get
                Return If(interno Is Nothing, 0, 1)
            End Get
        End Property

        Protected Overrides Function GetVisualChild(index As Integer) As Visual
            Return interno
        End Function

        Private Sub AplicaSoloLectura()
            Dim ro = soloLectura OrElse Not mostrarEditor
            If TypeOf interno Is TextBox Then
                CType(interno, TextBox).IsReadOnly = ro
            ElseIf interno IsNot Nothing Then
                interno.IsEnabled = Not ro
            End If
        End Sub

        Private Sub CambiaValor(valor As Object)
            If IsKeyboardFocusWithin Then cambiado = True
            OnEditValueChanged(valor)
        End Sub

        Protected Overridable Sub OnEditValueChanged(valor As Object)
        End Sub

        Protected Overrides Sub OnIsKeyboardFocusWithinChanged(e As DependencyPropertyChangedEventArgs)
            MyBase.OnIsKeyboardFocusWithinChanged(e)
            If IsKeyboardFocusWithin OrElse Not cambiado Then Return
            cambiado = False
            Dim args As New ValidationEventArgs With {.Value = EditValue}
            RaiseEvent Validate(Me, args)
            Dim c = TryCast(interno, Control)
            If c Is Nothing Then Return
            If args.IsValid Then c.ClearValue(Control.BorderBrushProperty) Else c.BorderBrush = Brushes.Red
        End Sub
    End Class

    ''' <summary>A TextBox whose text is EditValue.</summary>
    Public Class TextEdit
        Inherits BaseEdit

        Private ReadOnly caja As New TextBox

        Public Sub New()
            caja.SetBinding(TextBox.TextProperty, New Binding("EditValue") With {.Source = Me, .Mode = BindingMode.TwoWay, .UpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged})
            Hospeda(caja)
        End Sub

        Public Property MaxLength As Integer
            Get
                Return caja.MaxLength
            End Get
            Set(value As Integer)
                caja.MaxLength = value
            End Set
        End Property
    End Class

    ''' <summary>A PasswordBox whose password is EditValue.</summary>
    Public Class PasswordBoxEdit
        Inherits BaseEdit

        Private ReadOnly caja As New PasswordBox

        Public Sub New()
            AddHandler caja.PasswordChanged, Sub() EditValue = caja.Password
            Hospeda(caja)
        End Sub

        Protected Overrides Sub OnEditValueChanged(valor As Object)
            Dim texto = If(valor Is Nothing, "", valor.ToString())
            If caja.Password <> texto Then caja.Password = texto
        End Sub
    End Class

    ''' <summary>A DatePicker whose date is EditValue.</summary>
    Public Class DateEdit
        Inherits BaseEdit

        Public Sub New()
            Dim selector As New DatePicker
            selector.SetBinding(DatePicker.SelectedDateProperty, New Binding("EditValue") With {.Source = Me, .Mode = BindingMode.TwoWay})
            Hospeda(selector)
        End Sub
    End Class

    ''' <summary>A CheckBox: IsChecked and EditValue hold the same value.</summary>
    Public Class CheckEdit
        Inherits BaseEdit

        Public Shared ReadOnly IsCheckedProperty As DependencyProperty = DependencyProperty.Register("IsChecked", GetType(Boolean?), GetType(CheckEdit),
            New FrameworkPropertyMetadata(False, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, Sub(d, e) CType(d, CheckEdit).EditValue = e.NewValue))

        Public Sub New()
            Dim casilla As New CheckBox With {.VerticalAlignment = VerticalAlignment.Center}
            casilla.SetBinding(ToggleButton.IsCheckedProperty, New Binding("IsChecked") With {.Source = Me, .Mode = BindingMode.TwoWay})
            Hospeda(casilla)
        End Sub

        Public Property IsChecked As Boolean?
            Get
                Return CType(GetValue(IsCheckedProperty), Boolean?)
            End Get
            Set(value As Boolean?)
                SetValue(IsCheckedProperty, value)
            End Set
        End Property

        Protected Overrides Sub OnEditValueChanged(valor As Object)
            IsChecked = CType(valor, Boolean?)
        End Sub
    End Class

    ''' <summary>A ComboBox: EditValue is the SelectedValue when ValueMember is set, else the SelectedItem.</summary>
    Public Class ComboBoxEdit
        Inherits BaseEdit

        Private ReadOnly combo As New ComboBox

        Public Sub New()
            Hospeda(combo)
        End Sub

        ''' <summary>
        ''' Of these settings, only DisplayMember, ValueMember, IsTextEditable and IncrementalSearch
        ''' reach the ComboBox, and only once, in OnInitialized. The others are stored and ignored,
        ''' whereas DevExpress acts on them; for instance, AutoComplete completes typed text. As
        ''' plain properties, none of them can take a binding, unlike the dependency properties of
        ''' DevExpress.
        ''' </summary>
        Public Property DisplayMember As String
        Public Property ValueMember As String
        Public Property IsTextEditable As Boolean
        Public Property IncrementalSearch As Boolean = True
        Public Property AllowMouseWheel As Boolean = True
        Public Property AutoComplete As Boolean
        Public Property ImmediatePopup As Boolean
        Public Property ShowCustomItems As Boolean
        Public Property NullValueButtonPlacement As EditorPlacement
        Public Property PopupSizeMode As PopupSizeMode

        Public Property ItemsSource As IEnumerable
            Get
                Return combo.ItemsSource
            End Get
            Set(value As IEnumerable)
                combo.ItemsSource = value
            End Set
        End Property

        ' The attributes are applied once XAML has set them all.
        Protected Overrides Sub OnInitialized(e As EventArgs)
            MyBase.OnInitialized(e)
            combo.DisplayMemberPath = DisplayMember
            combo.SelectedValuePath = ValueMember
            combo.IsEditable = IsTextEditable
            combo.IsTextSearchEnabled = IncrementalSearch
            Dim seleccion = If(String.IsNullOrEmpty(ValueMember), Selector.SelectedItemProperty, Selector.SelectedValueProperty)
            combo.SetBinding(seleccion, New Binding("EditValue") With {.Source = Me, .Mode = BindingMode.TwoWay})
        End Sub
    End Class

    ''' <summary>An Image showing EditValue: an ImageSource or the bytes of a picture.</summary>
    Public Class ImageEdit
        Inherits BaseEdit

        Private ReadOnly imagen As New Image With {.Stretch = Stretch.Uniform}

        Public Sub New()
            Hospeda(imagen)
        End Sub

        Protected Overrides Sub OnEditValueChanged(valor As Object)
            Dim bytes = TryCast(valor, Byte())
            If bytes Is Nothing OrElse bytes.Length = 0 Then
                imagen.Source = TryCast(valor, ImageSource)
                Return
            End If
            Dim bmp As New BitmapImage
            bmp.BeginInit()
            bmp.CacheOption = BitmapCacheOption.OnLoad
            bmp.StreamSource = New MemoryStream(bytes)
            bmp.EndInit()
            imagen.Source = bmp
        End Sub
    End Class
End Namespace

Namespace DevExpress.Xpf.Editors.Settings
    Public MustInherit Class BaseEditSettings
        Inherits DependencyObject
    End Class

    ''' <summary>The list a combo column or a bar item offers.</summary>
    Public Class ComboBoxEditSettings
        Inherits BaseEditSettings

        Public Shared ReadOnly ItemsSourceProperty As DependencyProperty = DependencyProperty.Register("ItemsSource", GetType(IEnumerable), GetType(ComboBoxEditSettings))

        Public Property ItemsSource As IEnumerable
            Get
                Return CType(GetValue(ItemsSourceProperty), IEnumerable)
            End Get
            Set(value As IEnumerable)
                SetValue(ItemsSourceProperty, value)
            End Set
        End Property

        Public Property DisplayMember As String
        Public Property ValueMember As String
    End Class
End Namespace
