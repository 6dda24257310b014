' Plain stand-in for the DevExpress WPF v14.2 layout controls (LayoutControl, LayoutGroup, LayoutItem).
<Assembly: XmlnsDefinition("http://schemas.devexpress.com/winfx/2008/xaml/layoutcontrol", "DevExpress.Xpf.LayoutControl")>

Namespace DevExpress.Xpf.LayoutControl
    Public Enum LayoutGroupView
        Group
        GroupBox
        ''' <summary>
        ''' Tabs gets no tab control in this stub: such a group is drawn like Group, while
        ''' DevExpress shows its children as tabs.
        ''' </summary>
        Tabs
    End Enum

    Public Enum LayoutItemLabelsAlignment
        [Default]
        Local
        Top
    End Enum

    Public Enum LayoutItemLabelPosition
        Left
        Top
    End Enum

    ''' <summary>Lays its items one below the other (Vertical) or side by side (Horizontal); the last one takes
    ''' the rest of the room. With View GroupBox the items sit in a GroupBox titled Header.</summary>
    Public Class LayoutGroup
        Inherits HeaderedItemsControl

        Private vista As LayoutGroupView

        Public Sub New()
            ItemsPanel = New ItemsPanelTemplate(New FrameworkElementFactory(GetType(DockPanel)))
            AplicaVista()
        End Sub

        Public Property Orientation As Orientation = Orientation.Horizontal

        Public Property View As LayoutGroupView
            Get
                Return vista
            End Get
            Set(value As LayoutGroupView)
                vista = value
                AplicaVista()
            End Set
        End Property

        ''' <summary>
        ''' ItemLabelsAlignment is only stored; no label alignment is applied here.
        ''' </summary>
        Public Property ItemLabelsAlignment As LayoutItemLabelsAlignment

        Private Sub AplicaVista()
            Dim raiz As New FrameworkElementFactory(GetType(ItemsPresenter))
            If vista = LayoutGroupView.GroupBox Then
                Dim caja As New FrameworkElementFactory(GetType(GroupBox))
                caja.SetValue(HeaderedContentControl.HeaderProperty, New TemplateBindingExtension(HeaderProperty))
                caja.AppendChild(raiz)
                raiz = caja
            End If
            Template = New ControlTemplate(GetType(LayoutGroup)) With {.VisualTree = raiz}
        End Sub

        Protected Overrides Sub PrepareContainerForItemOverride(element As DependencyObject, item As Object)
            MyBase.PrepareContainerForItemOverride(element, item)
            DockPanel.SetDock(CType(element, UIElement), If(Orientation = Orientation.Horizontal, Dock.Left, Dock.Top))
        End Sub
    End Class

    ''' <summary>The outer layout group; AllowVerticalSizing is kept on the elements it is set on.</summary>
    Public Class LayoutControl
        Inherits LayoutGroup

        ''' <summary>
        ''' AllowVerticalSizing is only stored in this stub: no splitter is added, unlike
        ''' DevExpress, where it lets the user drag to resize the element's height.
        ''' </summary>
        Public Shared ReadOnly AllowVerticalSizingProperty As DependencyProperty = DependencyProperty.RegisterAttached("AllowVerticalSizing", GetType(Boolean), GetType(LayoutControl))

        Public Shared Function GetAllowVerticalSizing(elemento As DependencyObject) As Boolean
            Return CBool(elemento.GetValue(AllowVerticalSizingProperty))
        End Function

        Public Shared Sub SetAllowVerticalSizing(elemento As DependencyObject, value As Boolean)
            elemento.SetValue(AllowVerticalSizingProperty, value)
        End Sub
    End Class

    ''' <summary>Its Label beside (or above) its Content; the content stays the item's logical child.</summary>
    Public Class LayoutItem
        Inherits ContentControl

        Public Shared ReadOnly LabelProperty As DependencyProperty = DependencyProperty.Register("Label", GetType(String), GetType(LayoutItem))

        Private Shared ReadOnly plantillaIzquierda As ControlTemplate = Plantilla(Dock.Left)
        Private Shared ReadOnly plantillaArriba As ControlTemplate = Plantilla(Dock.Top)
        Private posicion As LayoutItemLabelPosition

        Public Sub New()
            Template = plantillaIzquierda
            Margin = New Thickness(4, 2, 4, 2)
            VerticalAlignment = VerticalAlignment.Top
        End Sub

        Public Property Label As String
            Get
                Return CStr(GetValue(LabelProperty))
            End Get
            Set(value As String)
                SetValue(LabelProperty, value)
            End Set
        End Property

        Public Property LabelPosition As LayoutItemLabelPosition
            Get
                Return posicion
            End Get
            Set(value As LayoutItemLabelPosition)
                posicion = value
                Template = If(value = LayoutItemLabelPosition.Top, plantillaArriba, plantillaIzquierda)
            End Set
        End Property

        Private Shared Function Plantilla(lado As Dock) As ControlTemplate
            Dim panel As New FrameworkElementFactory(GetType(DockPanel))
            Dim etiqueta As New FrameworkElementFactory(GetType(TextBlock))
            etiqueta.SetValue(TextBlock.TextProperty, New TemplateBindingExtension(LabelProperty))
            etiqueta.SetValue(DockPanel.DockProperty, lado)
            etiqueta.SetValue(FrameworkElement.VerticalAlignmentProperty, VerticalAlignment.Center)
            etiqueta.SetValue(FrameworkElement.MarginProperty, New Thickness(0, 0, 6, 2))
            panel.AppendChild(etiqueta)
            panel.AppendChild(New FrameworkElementFactory(GetType(ContentPresenter)))
            Return New ControlTemplate(GetType(LayoutItem)) With {.VisualTree = panel}
        End Function
    End Class
End Namespace
