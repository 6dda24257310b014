'''<summary>
'''ucAutor
'''</summary>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class ucAutor
    Inherits Global.System.Windows.Controls.UserControl
    Implements Global.System.Windows.Markup.IComponentConnector

    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents lgDetalle As Global.DevExpress.Xpf.LayoutControl.LayoutGroup

    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents LayoutIstem8 As Global.tsWPF.tsLayoutItem

    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents TextEdsit3 As Global.DevExpress.Xpf.Editors.TextEdit

    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents LayoutItem1 As Global.tsWPF.tsLayoutItem

    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents TextEdit1 As Global.DevExpress.Xpf.Editors.TextEdit

    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents LayoutItem8 As Global.tsWPF.tsLayoutItem

    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents TextEdit3 As Global.DevExpress.Xpf.Editors.TextEdit

    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents LayoutItdem1 As Global.tsWPF.tsLayoutItem

    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents TextEddit1 As Global.DevExpress.Xpf.Editors.TextEdit

    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents LayoutItem9 As Global.tsWPF.tsLayoutItem

    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents TextEdit4 As Global.DevExpress.Xpf.Editors.DateEdit

    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents LayoutItem10 As Global.tsWPF.tsLayoutItem

    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents TextEdit5 As Global.DevExpress.Xpf.Editors.DateEdit

    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents cbSexo As Global.DevExpress.Xpf.Editors.ComboBoxEdit

    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents cbNacionalidad As Global.DevExpress.Xpf.Editors.ComboBoxEdit

    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents DXTabControl1 As Global.DevExpress.Xpf.Core.DXTabControl

    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents gcVersiones As Global.tsWPF.tsGridControl

    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents tvVersiones As Global.DevExpress.Xpf.Grid.TableView

    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents gcObras As Global.tsWPF.tsGridControl

    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents tvObras As Global.DevExpress.Xpf.Grid.TableView

    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents gcEnlacesExternos As Global.tsWPF.tsGridControl

    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents tvEnlacesExternos As Global.DevExpress.Xpf.Grid.TableView

    Private _contentLoaded As Boolean

    '''<summary>
    '''InitializeComponent
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("PresentationBuildTasks", "4.0.0.0")>  _
    Public Sub InitializeComponent() Implements Global.System.Windows.Markup.IComponentConnector.InitializeComponent
        If _contentLoaded Then
            Return
        End If
        _contentLoaded = true
        Dim resourceLocater As Global.System.Uri = New Global.System.Uri("/GestionMirolia;component/ucautor.xaml", Global.System.UriKind.Relative)
        Global.System.Windows.Application.LoadComponent(Me, resourceLocater)
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("PresentationBuildTasks", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never),  _
     Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1033:InterfaceMethodsShouldBeCallableByChildTypes"),  _
     Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Maintainability", "CA1502:AvoidExcessiveComplexity"),  _
     Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1800:DoNotCastUnnecessarily")>  _
    Public Sub Connect(ByVal connectionId As Integer, ByVal target As Object) Implements Global.System.Windows.Markup.IComponentConnector.Connect
        If (connectionId = 1) Then
            Me.lgDetalle = CType(target,Global.DevExpress.Xpf.LayoutControl.LayoutGroup)
            Return
        End If
        If (connectionId = 2) Then
            Me.LayoutIstem8 = CType(target,Global.tsWPF.tsLayoutItem)
            Return
        End If
        If (connectionId = 3) Then
            Me.TextEdsit3 = CType(target,Global.DevExpress.Xpf.Editors.TextEdit)
            Return
        End If
        If (connectionId = 4) Then
            Me.LayoutItem1 = CType(target,Global.tsWPF.tsLayoutItem)
            Return
        End If
        If (connectionId = 5) Then
            Me.TextEdit1 = CType(target,Global.DevExpress.Xpf.Editors.TextEdit)
            Return
        End If
        If (connectionId = 6) Then
            Me.LayoutItem8 = CType(target,Global.tsWPF.tsLayoutItem)
            Return
        End If
        If (connectionId = 7) Then
            Me.TextEdit3 = CType(target,Global.DevExpress.Xpf.Editors.TextEdit)
            Return
        End If
        If (connectionId = 8) Then
            Me.LayoutItdem1 = CType(target,Global.tsWPF.tsLayoutItem)
            Return
        End If
        If (connectionId = 9) Then
            Me.TextEddit1 = CType(target,Global.DevExpress.Xpf.Editors.TextEdit)
            Return
        End If
        If (connectionId = 10) Then
            Me.LayoutItem9 = CType(target,Global.tsWPF.tsLayoutItem)
            Return
        End If
        If (connectionId = 11) Then
            Me.TextEdit4 = CType(target,Global.DevExpress.Xpf.Editors.DateEdit)
            Return
        End If
        If (connectionId = 12) Then
            Me.LayoutItem10 = CType(target,Global.tsWPF.tsLayoutItem)
            Return
        End If
        If (connectionId = 13) Then
            Me.TextEdit5 = CType(target,Global.DevExpress.Xpf.Editors.DateEdit)
            Return
        End If
        If (connectionId = 14) Then
            Me.cbSexo = CType(target,Global.DevExpress.Xpf.Editors.ComboBoxEdit)
            Return
        End If
        If (connectionId = 15) Then
            Me.cbNacionalidad = CType(target,Global.DevExpress.Xpf.Editors.ComboBoxEdit)
            Return
        End If
        If (connectionId = 16) Then
            Me.DXTabControl1 = CType(target,Global.DevExpress.Xpf.Core.DXTabControl)
            Return
        End If
        If (connectionId = 17) Then
            Me.gcVersiones = CType(target,Global.tsWPF.tsGridControl)
            Return
        End If
        If (connectionId = 18) Then
            Me.tvVersiones = CType(target,Global.DevExpress.Xpf.Grid.TableView)
            Return
        End If
        If (connectionId = 19) Then
            Me.gcObras = CType(target,Global.tsWPF.tsGridControl)
            Return
        End If
        If (connectionId = 20) Then
            Me.tvObras = CType(target,Global.DevExpress.Xpf.Grid.TableView)
            Return
        End If
        If (connectionId = 21) Then
            Me.gcEnlacesExternos = CType(target,Global.tsWPF.tsGridControl)
            Return
        End If
        If (connectionId = 22) Then
            Me.tvEnlacesExternos = CType(target,Global.DevExpress.Xpf.Grid.TableView)
            Return
        End If
        Me._contentLoaded = true
    End Sub
End Class
