' Plain stand-in for the DevExpress WPF v14.2 grid controls (GridControl over a WPF DataGrid, GridColumn, TableView, LookUpEdit).
Imports System.Globalization
Imports System.Reflection
Imports DevExpress.Xpf.Editors.Settings

<Assembly: XmlnsDefinition("http://schemas.devexpress.com/winfx/2008/xaml/grid", "DevExpress.Xpf.Grid")>
<Assembly: XmlnsDefinition("http://schemas.devexpress.com/winfx/2008/xaml/grid", "DevExpress.Xpf.Grid.LookUp")>

Namespace DevExpress.Data
    Public Enum UnboundColumnType
        Bound
        [Integer]
        [Decimal]
        DateTime
        [String]
        [Boolean]
        [Object]
    End Enum
End Namespace

Namespace DevExpress.Xpf.Grid.LookUp
    ''' <summary>Behaves like a ComboBoxEdit.</summary>
    Public Class LookUpEdit
        Inherits DevExpress.Xpf.Editors.ComboBoxEdit
    End Class
End Namespace

Namespace DevExpress.Xpf.Grid
    Public Enum AutoGenerateColumnsMode
        None
        AddNew
        KeepOld
        RemoveOld
    End Enum

    Public Enum MultiSelectMode
        None
        Row
        Cell
    End Enum

    Public Enum NewItemRowPosition
        None
        Top
        Bottom
    End Enum

    ''' <summary>Shows ItemsSource in a WPF DataGrid: one DataGrid column per GridColumn, and one per simple-typed
    ''' property of the rows when no GridColumn is declared or, with AddNew, after the declared ones. A row handle is the row's index in the grid.</summary>
    <ContentProperty("Columns")>
    Public Class GridControl
        Inherits Control

        Public Const NewItemRowHandle As Integer = -2147483647

        Public Shared ReadOnly ItemsSourceProperty As DependencyProperty = DependencyProperty.Register("ItemsSource", GetType(Object), GetType(GridControl),
            New PropertyMetadata(Nothing, Sub(d, e) CType(d, GridControl).CambiaOrigen()))

        Public Event CustomUnboundColumnData(sender As Object, e As GridColumnDataEventArgs)

        Private ReadOnly rejilla As New DataGrid With {.AutoGenerateColumns = False, .ColumnWidth = DataGridLength.Auto, .CanUserDeleteRows = False, .SelectionUnit = DataGridSelectionUnit.FullRow}
        Private ReadOnly columnasDe As New Dictionary(Of DataGridColumn, GridColumn)
        Private filaNueva As Object

        Public Sub New()
            Focusable = False
            OverridesDefaultStyle = True
            AddVisualChild(rejilla)
            AddHandler rejilla.CellEditEnding, AddressOf AlTerminarEdicion
            AddHandler rejilla.InitializingNewItem, AddressOf AlCrearFila
        End Sub

        Protected Overrides ReadOnly Property VisualChildrenCount As Integer
            Get
                Return 1
            End Get
        End Property

        Protected Overrides Function GetVisualChild(index As Integer) As Visual
            Return rejilla
        End Function

        Public ReadOnly Property Columns As New List(Of GridColumn)
        Public ReadOnly Property SortInfo As New List(Of GridSortInfo)
        Public Property View As TableView
        Public Property AutoGenerateColumns As AutoGenerateColumnsMode
        Public Property SelectionMode As MultiSelectMode

        Public Property ItemsSource As Object
            Get
                Return GetValue(ItemsSourceProperty)
            End Get
            Set(value As Object)
                SetValue(ItemsSourceProperty, value)
            End Set
        End Property

        Public ReadOnly Property SelectedItems As IList
            Get
                Return rejilla.SelectedItems
            End Get
        End Property

        ''' <summary>The row of the current cell.</summary>
        Public ReadOnly Property CurrentItem As Object
            Get
                Return If(rejilla.CurrentItem Is CollectionView.NewItemPlaceholder, Nothing, rejilla.CurrentItem)
            End Get
        End Property

        ''' <summary>The GridColumn of the current cell.</summary>
        Public ReadOnly Property CurrentColumn As GridColumn
            Get
                Dim c As GridColumn = Nothing
                If rejilla.CurrentColumn IsNot Nothing Then columnasDe.TryGetValue(rejilla.CurrentColumn, c)
                Return c
            End Get
        End Property

        Public Sub SelectItem(rowHandle As Integer)
            If SelectionMode = MultiSelectMode.None Then
                rejilla.SelectedItem = FilaDe(rowHandle)
            Else
                rejilla.SelectedItems.Add(FilaDe(rowHandle))
            End If
        End Sub

        Public Function GetRowHandleByListIndex(listIndex As Integer) As Integer
            Return rejilla.Items.IndexOf(CType(ItemsSource, IEnumerable).Cast(Of Object)().ElementAt(listIndex))
        End Function

        Public Sub SetCellValue(rowHandle As Integer, fieldName As String, value As Object)
            Dim fila = FilaDe(rowHandle)
            fila.GetType().GetProperty(fieldName).SetValue(fila, value, Nothing)
        End Sub

        ''' <summary>Reads the rows and the unbound values again.</summary>
        Public Sub RefreshData()
            rejilla.CommitEdit(DataGridEditingUnit.Row, True)
            rejilla.Items.Refresh()
        End Sub

        Private Function FilaDe(rowHandle As Integer) As Object
            Return If(rowHandle = NewItemRowHandle, filaNueva, rejilla.Items(rowHandle))
        End Function

        Friend Shared Function ValorCampo(fila As Object, campo As String) As Object
            Dim p = If(fila Is Nothing OrElse campo Is Nothing, Nothing, fila.GetType().GetProperty(campo))
            Return If(p Is Nothing, Nothing, p.GetValue(fila, Nothing))
        End Function

        Friend Function ValorSinEnlazar(columna As GridColumn, fila As Object) As Object
            Dim e As New GridColumnDataEventArgs With {.Column = columna, .Fila = fila}
            RaiseEvent CustomUnboundColumnData(Me, e)
            Return e.Value
        End Function

        Protected Overrides Sub OnInitialized(e As EventArgs)
            MyBase.OnInitialized(e)
            Reconstruye()
        End Sub

        Private Sub CambiaOrigen()
            rejilla.ItemsSource = TryCast(ItemsSource, IEnumerable)
            ' A source whose view cannot sort (an EntityCollection) is shown as a list of its rows, which can.
            If SortInfo.Count > 0 AndAlso Not rejilla.Items.CanSort Then rejilla.ItemsSource = CType(ItemsSource, IEnumerable).Cast(Of Object)().ToList()
            Reconstruye()
        End Sub

        ''' <summary>The type of the rows: the T of IEnumerable(Of T), or the type of the first row.</summary>
        Private Function TipoFila() As Type
            If ItemsSource Is Nothing Then Return Nothing
            Dim t = ItemsSource.GetType()
            Dim generico = t.GetInterfaces().Concat({t}).FirstOrDefault(Function(i) i.IsGenericType AndAlso i.GetGenericTypeDefinition() Is GetType(IEnumerable(Of )))
            If generico IsNot Nothing AndAlso generico.GetGenericArguments()(0) IsNot GetType(Object) Then Return generico.GetGenericArguments()(0)
            Dim primera = CType(ItemsSource, IEnumerable).Cast(Of Object)().FirstOrDefault()
            Return If(primera Is Nothing, Nothing, primera.GetType())
        End Function

        ' Generated columns skip navigation properties and EntityObject's own EntityKey and EntityState.
        Private Shared Function EsSimple(p As PropertyInfo) As Boolean
            If p.Name = "EntityKey" OrElse p.Name = "EntityState" OrElse p.GetIndexParameters().Length > 0 Then Return False
            Dim t = If(Nullable.GetUnderlyingType(p.PropertyType), p.PropertyType)
            Return t.IsPrimitive OrElse t.IsEnum OrElse t Is GetType(String) OrElse t Is GetType(Decimal) OrElse t Is GetType(Date) OrElse t Is GetType(Guid) OrElse t Is GetType(TimeSpan)
        End Function

        Private Sub Reconstruye()
            Dim v = If(View, New TableView)
            rejilla.IsReadOnly = Not v.AllowEditing
            rejilla.CanUserAddRows = v.AllowEditing AndAlso v.NewItemRowPosition <> NewItemRowPosition.None
            rejilla.MinRowHeight = v.RowMinHeight
            rejilla.HeadersVisibility = If(v.ShowIndicator, DataGridHeadersVisibility.All, DataGridHeadersVisibility.Column)
            ' MultiSelectMode.Cell gives extended row selection in this stub, because
            ' SelectionUnit stays FullRow; in DevExpress, Cell mode selects single cells.
            rejilla.SelectionMode = If(SelectionMode = MultiSelectMode.None, DataGridSelectionMode.Single, DataGridSelectionMode.Extended)
            Dim tipo = TipoFila()
            Dim declaradas As IEnumerable(Of GridColumn) = Columns
            ' Columns are generated whenever none are declared, whatever AutoGenerateColumns says,
            ' so None still generates them here, while DevExpress generates none with None. Once
            ' any column is declared, only AddNew adds generated columns here, whereas DevExpress
            ' also generates them with KeepOld and RemoveOld.
            If (Columns.Count = 0 OrElse AutoGenerateColumns = AutoGenerateColumnsMode.AddNew) AndAlso tipo IsNot Nothing Then
                declaradas = Columns.Concat(From p In tipo.GetProperties() Where EsSimple(p) AndAlso Not Columns.Any(Function(c) c.FieldName = p.Name) Select New GridColumn With {.FieldName = p.Name}).ToList()
            End If
            rejilla.Columns.Clear()
            columnasDe.Clear()
            For Each c In declaradas
                Dim col = c.CreaColumna(Me, tipo, v.AutoWidth)
                columnasDe(col) = c
                rejilla.Columns.Add(col)
            Next
            If rejilla.Items.CanSort Then
                rejilla.Items.SortDescriptions.Clear()
                For Each s In SortInfo
                    ' Every sort is ascending in this stub, because its GridSortInfo has no
                    ' SortOrder; DevExpress's GridSortInfo carries one and can sort descending.
                    ' Sorting is also skipped when the view cannot sort and SortInfo was empty
                    ' when ItemsSource was set.
                    rejilla.Items.SortDescriptions.Add(New SortDescription(s.FieldName, ListSortDirection.Ascending))
                Next
            End If
        End Sub

        ''' <summary>Raises the view's CellValueChanged once the edited value has reached the row, if it changed.</summary>
        Private Sub AlTerminarEdicion(sender As Object, e As DataGridCellEditEndingEventArgs)
            Dim columna As GridColumn = Nothing
            If e.EditAction <> DataGridEditAction.Commit OrElse Not columnasDe.TryGetValue(e.Column, columna) Then Return
            Dim fila = e.Row.Item
            Dim anterior = ValorCampo(fila, columna.FieldName)
            Dispatcher.InvokeAsync(Sub()
                                       Dim valor = ValorCampo(fila, columna.FieldName)
                                       If View IsNot Nothing AndAlso Not Equals(valor, anterior) Then
                                           View.AlCambiarCelda(New CellValueChangedEventArgs With {.Column = columna, .Row = fila, .Value = valor})
                                       End If
                                   End Sub)
        End Sub

        Private Sub AlCrearFila(sender As Object, e As InitializingNewItemEventArgs)
            filaNueva = e.NewItem
            If View IsNot Nothing Then View.AlCrearFila(New InitNewRowEventArgs With {.RowHandle = NewItemRowHandle})
        End Sub
    End Class

    ''' <summary>A column. As the converter of an unbound column it asks the grid's CustomUnboundColumnData for each row's value.</summary>
    Public Class GridColumn
        Implements IValueConverter

        Private columna As DataGridColumn
        Private grid As GridControl
        Private esVisible As Boolean = True

        Public Property FieldName As String
        Public Property Header As Object
        Public Property Width As Double = Double.NaN
        Public Property AllowEditing As Boolean = True
        Public Property [ReadOnly] As Boolean
        Public Property FixedWidth As Boolean
        ''' <summary>
        ''' IsSmart is only stored and changes nothing in this stub.
        ''' </summary>
        Public Property IsSmart As Boolean
        Public Property UnboundType As DevExpress.Data.UnboundColumnType
        Public Property CellTemplate As DataTemplate
        Public Property EditSettings As BaseEditSettings

        Public Property Visible As Boolean
            Get
                Return esVisible
            End Get
            Set(value As Boolean)
                esVisible = value
                If columna IsNot Nothing Then columna.Visibility = If(value, Visibility.Visible, Visibility.Collapsed)
            End Set
        End Property

        ''' <summary>The DataGrid column that shows this column: template, combo, check box or text.</summary>
        Friend Function CreaColumna(grid As GridControl, tipoFila As Type, anchoAuto As Boolean) As DataGridColumn
            Me.grid = grid
            Dim propiedad = If(tipoFila Is Nothing OrElse FieldName Is Nothing, Nothing, tipoFila.GetProperty(FieldName))
            Dim tipo = If(propiedad Is Nothing, Nothing, If(Nullable.GetUnderlyingType(propiedad.PropertyType), propiedad.PropertyType))
            Dim enlace = New Binding(If(FieldName, "")) With {.Mode = If(propiedad IsNot Nothing AndAlso Not propiedad.CanWrite, BindingMode.OneWay, BindingMode.Default)}
            ' Only ComboBoxEditSettings changes the column here. Any other EditSettings falls back
            ' to a text or check-box column, unlike DevExpress, where each kind of settings picks
            ' its own editor.
            Dim combo = TryCast(EditSettings, ComboBoxEditSettings)
            Dim sinEnlazar = UnboundType <> DevExpress.Data.UnboundColumnType.Bound
            If CellTemplate IsNot Nothing Then
                columna = New DataGridTemplateColumn With {.CellTemplate = CellTemplate}
            ElseIf combo IsNot Nothing AndAlso Not sinEnlazar Then
                Dim cb As New DataGridComboBoxColumn With {.SelectedValueBinding = enlace, .DisplayMemberPath = combo.DisplayMember, .SelectedValuePath = combo.ValueMember}
                BindingOperations.SetBinding(cb, DataGridComboBoxColumn.ItemsSourceProperty, New Binding("ItemsSource") With {.Source = combo})
                columna = cb
            Else
                If sinEnlazar Then
                    enlace = New Binding With {.Mode = BindingMode.OneWay, .Converter = Me}
                    tipo = If(UnboundType = DevExpress.Data.UnboundColumnType.Boolean, GetType(Boolean), Nothing)
                End If
                columna = If(tipo Is GetType(Boolean), New DataGridCheckBoxColumn With {.Binding = enlace}, CType(New DataGridTextColumn With {.Binding = enlace}, DataGridColumn))
            End If
            columna.Header = If(Header, FieldName)
            columna.IsReadOnly = [ReadOnly] OrElse Not AllowEditing OrElse sinEnlazar
            columna.CanUserResize = Not FixedWidth
            If Not Double.IsNaN(Width) Then
                columna.Width = New DataGridLength(Width)
            ElseIf anchoAuto Then
                columna.Width = New DataGridLength(1, DataGridLengthUnitType.Star)
            End If
            columna.Visibility = If(esVisible, Visibility.Visible, Visibility.Collapsed)
            Return columna
        End Function

        Private Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
            Return grid.ValorSinEnlazar(Me, value)
        End Function

        Private Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
            Return Binding.DoNothing
        End Function
    End Class

    Public Class GridSortInfo
        Public Property FieldName As String
    End Class

    Public Class FormatCondition
        Public Property FieldName As String
        Public Property Expression As String
        Public Property CellStyle As Style
    End Class

    ''' <summary>The settings of the grid's view and the events of its cells and new rows.</summary>
    Public Class TableView
        Public Property AutoWidth As Boolean
        Public Property AllowEditing As Boolean = True
        Public Property NewItemRowPosition As NewItemRowPosition
        Public Property RowMinHeight As Double
        Public Property ShowIndicator As Boolean = True
        ''' <summary>
        ''' These view settings are only stored, and nothing in this stub reads them: no group
        ''' panel, search panel buttons, column chooser, focused-cell highlight, auto filter row,
        ''' total summary or format conditions appear, as they can in DevExpress.
        ''' ShowHorizontalScrollBar is ignored as well.
        ''' </summary>
        Public Property ShowGroupPanel As Boolean = True
        Public Property ShowSearchPanelFindButton As Boolean
        Public Property ShowSearchPanelClearButton As Boolean
        Public Property ShowColumnChooser As Boolean
        Public Property ShowHorizontalScrollBar As Boolean = True
        Public Property HighlightFocusedCell As Boolean
        Public Property ShowAutoFilterRow As Boolean
        Public Property ShowFixedTotalSummary As Boolean
        Public ReadOnly Property FormatConditions As New List(Of FormatCondition)

        Public Event CellValueChanged(sender As Object, e As CellValueChangedEventArgs)
        Public Event InitNewRow(sender As Object, e As InitNewRowEventArgs)

        Friend Sub AlCambiarCelda(e As CellValueChangedEventArgs)
            RaiseEvent CellValueChanged(Me, e)
        End Sub

        Friend Sub AlCrearFila(e As InitNewRowEventArgs)
            RaiseEvent InitNewRow(Me, e)
        End Sub
    End Class

    Public Class RowData
        Public Property Row As Object
    End Class

    Public Class EditGridCellData
        Public Sub New(column As GridColumn, row As Object)
            Me.Column = column
            RowData = New RowData With {.Row = row}
        End Sub

        Public ReadOnly Property Column As GridColumn
        Public ReadOnly Property RowData As RowData
    End Class

    Public Class CellValueChangedEventArgs
        Inherits EventArgs
        Public Property Column As GridColumn
        Public Property Row As Object
        Public Property Value As Object
    End Class

    Public Class InitNewRowEventArgs
        Inherits EventArgs
        Public Property RowHandle As Integer
    End Class

    ''' <summary>Asks for the value of an unbound column in one row.</summary>
    Public Class GridColumnDataEventArgs
        Inherits EventArgs
        Friend Fila As Object
        Public Property Column As GridColumn
        ''' <summary>
        ''' IsGetData is always True, and unbound columns are always read-only in this stub, so
        ''' CustomUnboundColumnData is only ever asked for values. DevExpress also raises it with
        ''' IsSetData to store a value the user edited.
        ''' </summary>
        Public ReadOnly Property IsGetData As Boolean = True
        Public Property Value As Object

        Public Function GetListSourceFieldValue(fieldName As String) As Object
            Return GridControl.ValorCampo(Fila, fieldName)
        End Function
    End Class
End Namespace
