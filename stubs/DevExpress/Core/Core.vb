' Plain stand-in for the DevExpress WPF v14.2 core, bar, docking and navigation bar controls (DXWindow, DXMessageBox, DockLayoutManager, NavBarControl...).
<Assembly: XmlnsDefinition("http://schemas.devexpress.com/winfx/2008/xaml/core", "DevExpress.Xpf.Core")>
<Assembly: XmlnsDefinition("http://schemas.devexpress.com/winfx/2008/xaml/editors", "DevExpress.Xpf.Editors")>
<Assembly: XmlnsDefinition("http://schemas.devexpress.com/winfx/2008/xaml/editors", "DevExpress.Xpf.Editors.Settings")>
<Assembly: XmlnsDefinition("http://schemas.devexpress.com/winfx/2008/xaml/bars", "DevExpress.Xpf.Bars")>
<Assembly: XmlnsDefinition("http://schemas.devexpress.com/winfx/2008/xaml/docking", "DevExpress.Xpf.Docking")>
<Assembly: XmlnsDefinition("http://schemas.devexpress.com/winfx/2008/xaml/navbar", "DevExpress.Xpf.NavBar")>

Namespace DevExpress.Xpf.Core
    Public Class DXWindow
        Inherits Window
    End Class

    Public Class DXTabControl
        Inherits TabControl
    End Class

    Public Class DXTabItem
        Inherits TabItem
    End Class

    Public NotInheritable Class DXMessageBox
        ''' <summary>
        ''' Each overload passes its arguments to the plain WPF MessageBox, so the box is not drawn
        ''' with a DevExpress theme as DXMessageBox draws it.
        ''' </summary>
        Public Shared Function Show(texto As String) As MessageBoxResult
            Return MessageBox.Show(texto)
        End Function

        Public Shared Function Show(texto As String, titulo As String) As MessageBoxResult
            Return MessageBox.Show(texto, titulo)
        End Function

        Public Shared Function Show(texto As String, titulo As String, botones As MessageBoxButton) As MessageBoxResult
            Return MessageBox.Show(texto, titulo, botones)
        End Function
    End Class

    ''' <summary>Keeps the name of the theme the program chose; the stand-in draws plain WPF in any case.</summary>
    Public NotInheritable Class ThemeManager
        Public Shared Property ApplicationThemeName As String
    End Class

    ''' <summary>Shows one window of type T, non-modal, whose DataContext is the state given.</summary>
    Public NotInheritable Class DXSplashScreen
        Private Shared ventana As Window

        ''' <summary>
        ''' The window is created and shown on the calling thread and shares its dispatcher, whereas
        ''' DevExpress shows its splash screen on a thread of its own.
        ''' </summary>
        Public Shared Sub Show(Of T As {Window, New})()
            Close()
            ventana = New T()
            ventana.Show()
        End Sub

        Public Shared Sub SetState(state As Object)
            If ventana IsNot Nothing Then ventana.DataContext = state
        End Sub

        Public Shared ReadOnly Property IsActive As Boolean
            Get
                Return ventana IsNot Nothing
            End Get
        End Property

        Public Shared Sub Close()
            If ventana IsNot Nothing Then ventana.Close()
            ventana = Nothing
        End Sub
    End Class
End Namespace

Namespace DevExpress.Xpf.Bars
    Public Class ItemClickEventArgs
        Inherits EventArgs
    End Class

    Public Delegate Sub ItemClickEventHandler(sender As Object, e As ItemClickEventArgs)

    ''' <summary>An editor in a bar: with ComboBoxEditSettings it shows a ComboBox whose SelectedValue is EditValue.</summary>
    Public Class BarEditItem
        Inherits DevExpress.Xpf.Editors.BaseEdit

        Private ajustes As DevExpress.Xpf.Editors.Settings.BaseEditSettings

        ''' <summary>
        ''' Only ComboBoxEditSettings builds an editor here; other settings, or Nothing, host no new
        ''' control. The item is itself an editor control, not a bar item as BarEditItem is in
        ''' DevExpress.
        ''' </summary>
        Public Property EditSettings As DevExpress.Xpf.Editors.Settings.BaseEditSettings
            Get
                Return ajustes
            End Get
            Set(value As DevExpress.Xpf.Editors.Settings.BaseEditSettings)
                ajustes = value
                Dim s = TryCast(value, DevExpress.Xpf.Editors.Settings.ComboBoxEditSettings)
                If s Is Nothing Then Return
                Dim cb As New ComboBox With {.DisplayMemberPath = s.DisplayMember, .SelectedValuePath = s.ValueMember}
                cb.SetBinding(ItemsControl.ItemsSourceProperty, New Binding("ItemsSource") With {.Source = s})
                cb.SetBinding(Selector.SelectedValueProperty, New Binding("EditValue") With {.Source = Me, .Mode = BindingMode.TwoWay})
                Hospeda(cb)
            End Set
        End Property
    End Class
End Namespace

Namespace DevExpress.Xpf.Docking
    ''' <summary>Hosts the docking layout; raises DockItemClosed when a document leaves a DocumentGroup.</summary>
    Public Class DockLayoutManager
        Inherits ContentControl

        Public Event DockItemClosed(sender As Object, e As DevExpress.Xpf.Docking.Base.DockItemClosedEventArgs)

        Friend Sub AlCerrar(elemento As Object)
            RaiseEvent DockItemClosed(Me, New DevExpress.Xpf.Docking.Base.DockItemClosedEventArgs With {.Item = elemento})
        End Sub
    End Class

    ''' <summary>Lays its children side by side (or one above the other); the last one takes the rest of the room.</summary>
    Public Class LayoutGroup
        Inherits DockPanel

        Public Property Orientation As Orientation = Orientation.Horizontal

        Protected Overrides Function MeasureOverride(constraint As Size) As Size
            For Each hijo As UIElement In InternalChildren
                DockPanel.SetDock(hijo, If(Orientation = Orientation.Horizontal, Dock.Left, Dock.Top))
            Next
            Return MyBase.MeasureOverride(constraint)
        End Function
    End Class

    Public Class LayoutPanel
        Inherits ContentControl
    End Class

    ''' <summary>The documents: one TabItem each.</summary>
    Public Class DocumentGroup
        Inherits TabControl

        Protected Overrides Sub OnItemsChanged(e As Specialized.NotifyCollectionChangedEventArgs)
            MyBase.OnItemsChanged(e)
            If e.Action <> Specialized.NotifyCollectionChangedAction.Remove Then Return
            Dim p As DependencyObject = Me
            While p IsNot Nothing AndAlso Not TypeOf p Is DockLayoutManager
                p = LogicalTreeHelper.GetParent(p)
            End While
            If p IsNot Nothing Then
                For Each elemento In e.OldItems
                    CType(p, DockLayoutManager).AlCerrar(elemento)
                Next
            End If
        End Sub
    End Class
End Namespace

Namespace DevExpress.Xpf.Docking.Base
    Public Class DockItemClosedEventArgs
        Inherits EventArgs
        Public Property Item As Object
    End Class
End Namespace

Namespace DevExpress.Xpf.NavBar
    ''' <summary>Shows its groups one below the other, with a scroll bar when they do not fit.</summary>
    Public Class NavBarControl
        Inherits ItemsControl

        Public Sub New()
            Dim visor As New FrameworkElementFactory(GetType(ScrollViewer))
            visor.SetValue(ScrollViewer.VerticalScrollBarVisibilityProperty, ScrollBarVisibility.Auto)
            visor.AppendChild(New FrameworkElementFactory(GetType(ItemsPresenter)))
            Template = New ControlTemplate(GetType(NavBarControl)) With {.VisualTree = visor}
        End Sub

        Public ReadOnly Property Groups As ItemCollection
            Get
                Return Items
            End Get
        End Property
    End Class

    ''' <summary>A group that can be folded: its Header above its Items.</summary>
    Public Class NavBarGroup
        Inherits Expander

        Private ReadOnly lista As New ItemsControl With {.FontWeight = FontWeights.Normal, .Margin = New Thickness(12, 2, 2, 4)}

        Public Sub New()
            IsExpanded = True
            Content = lista
        End Sub

        Public ReadOnly Property Items As ItemCollection
            Get
                Return lista.Items
            End Get
        End Property
    End Class

    ''' <summary>A clickable entry of a group.</summary>
    Public Class NavBarItem
        Inherits ContentControl

        Public Event Click As EventHandler

        Public Sub New()
            Cursor = Cursors.Hand
            Margin = New Thickness(0, 2, 0, 2)
        End Sub

        Protected Overrides Sub OnMouseLeftButtonUp(e As MouseButtonEventArgs)
            MyBase.OnMouseLeftButtonUp(e)
            RaiseEvent Click(Me, EventArgs.Empty)
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraEditors.DXErrorProvider
    ''' <summary>
    ''' Only five values are defined; the DevExpress ErrorType also has User1 to User9.
    ''' </summary>
    Public Enum ErrorType
        None
        [Default]
        Information
        Warning
        Critical
    End Enum
End Namespace

Namespace DevExpress.XtraRichEdit
    ''' <summary>
    ''' Only three formats are defined; the DevExpress DocumentFormat also has others, such as
    ''' PlainText and OpenXml.
    ''' </summary>
    Public Enum DocumentFormat
        Undefined
        Rtf
        Html
    End Enum
End Namespace
