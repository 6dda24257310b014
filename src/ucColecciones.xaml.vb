''' <summary>
''' Lógica de interacción para ucColecciones.xaml
''' </summary>
Public Class ucColecciones
    Implements tsWPF.IApLineas
    Dim bd As bdMiroLia.miroliaEntities

    Public ReadOnly Property Titulo As String Implements tsWPF.IApLineas.Titulo
        Get
            Return "Colecciones"
        End Get
    End Property

    ''' <summary>
    ''' Estado de las propiedades del control
    ''' <paramref name="Celda">En este parámetro se pasa la <see cref="Celda">celda</see>
    ''' para extraer los datos de la <see cref="FilaData">fila</see>, y averiguar el 
    ''' tipo de <see cref="Relacion">relación</see>. Con el dato de la relación se 
    ''' nos indicará en tipo de <see cref="Tarea">tarea</see> a realizar.</paramref>
    ''' <paramref name="Defecto">Este parámetro es para indicar si la tarea a ejecutar,
    ''' saldrá a partir de una <see cref="ConfiguracionGrid">configuración por defecto</see></paramref>
    ''' </summary>
    ''' <param name="Celda"></param>
    ''' <param name="Defecto"></param>
    Private Sub ApLineas_Enlazar(Celda As DevExpress.Xpf.Grid.EditGridCellData, Defecto As Boolean) Handles ApLineas.Enlazar
        Dim col As bdMiroLia.colecciones = Celda.RowData.Row

        'Si quisiéramos abrir el detalle pasando el código de la colección, 
        'esta sería la forma:
        Dim uc As New ucColeccion
        ' The control must be hosted in a dxwInicio window to reach its grupodoc.
        Dim vnt As dxwInicio = Window.GetWindow(Me)
        ' Passing the row's idColeccion opens that collection; Nuevo passes Nothing instead to
        ' open a blank one.
        tsWPF.ApCabLin.AbrirUcCL(uc, vnt.grupodoc, Nothing, ApLineas.dcfg, ApLineas.dcn, 0, ApLineas.dsc, ApLineas.OtrosParametros, col.idColeccion, True, Nothing)
    End Sub

    ''' <summary>
    ''' Esta función es la encargada de establecer la relación 
    ''' entre el control lista o grid que hay que poblar, con 
    ''' el <see cref="tsWPF.ApLineas">control 'principal' de líneas</see>
    ''' que gobierna toda la carga de datos de las <see cref="IApCabLin">líneas</see>
    ''' </summary>
    ''' <param name="DataContext">Es el parámetro que debe recoger un control 
    ''' que implemente la interface <see cref="IApLineas"> y que identifica 
    ''' al control 'ApLin' como un control de Agile Project que enlaza 
    ''' las líneas del contenedor</see></param>
    Public Sub EstableceDataContext(ByRef DataContext As Object) Implements tsWPF.IApLineas.EstableceDataContext
        Try
            ' ToList runs the query once, sorted by Descripcion; an empty table yields an empty
            ' grid, not an error.
            Dim colecciones As List(Of bdMiroLia.colecciones) = (From c In bd.colecciones Order By c.Descripcion Select c).ToList()

            ' DataContext is ByRef, so the caller receives the same list instance that the grid
            ' shows.
            DataContext = colecciones
            gc.ItemsSource = colecciones
        Catch ex As Exception
            ' Any failure here, including a missing context, is only shown to the user and leaves
            ' the grid's ItemsSource unchanged.
            MsgBox(ex.Message)
        End Try
    End Sub

    Public ReadOnly Property NombreTablaBase As String Implements tsWPF.IApLineas.NombreTablaBase
        Get
            Return "colecciones"
        End Get
    End Property

    Public Sub Nuevo() Implements tsWPF.IApLineas.Nuevo
        Dim uc As New ucColeccion
        Dim vnt As dxwInicio = Window.GetWindow(Me)
        tsWPF.ApCabLin.AbrirUcCL(uc, vnt.grupodoc, Nothing, ApLineas.dcfg, ApLineas.dcn, 0, ApLineas.dsc, ApLineas.OtrosParametros, Nothing, True, Nothing)
    End Sub

    Private WithEvents ApLineas As tsWPF.ApLineas
    ''' <summary>
    ''' Método para establecer una relación entre el control ApLin (general)
    ''' y el ApLin específico para este cabecero – línea
    ''' </summary>
    ''' <param name="ApLin"></param>
    ''' <remarks></remarks>
    Public Sub EstableceApLin(ApLin As tsWPF.ApLineas) Implements tsWPF.IApLineas.EstableceApLin
        ' Assigning the WithEvents field attaches the Enlazar handler; Nuevo, ObtienePermisos and
        ' the row handler all read ApLineas and need this call before them.
        Me.ApLineas = ApLin
    End Sub

    Public Function ObtieneContexto(dcn As tsl5.Datos.DatosConexionCliente) As System.Data.Objects.ObjectContext Implements tsWPF.IApLineas.ObtieneContexto
        ' Creates the context that ObtienePermisos and EstableceDataContext read through bd, so
        ' the framework must call this first; until then bd is Nothing.
        bd = bdMiroLia.Utilidades.NuevaConexion(dcn.BasesDatos(0))
        Return bd
    End Function

    ''' <summary>
    ''' Devolvemos los permisos de un usuario sobre una mantenimiento concreto
    ''' </summary>
    ''' <returns></returns>
    Public Function ObtienePermisos() As tsWPF.Permisos Implements tsWPF.IApLineas.ObtienePermisos
        Return Comun.ObtienePermisos(bd, "AP.COLECCIONES", ApLineas.dsc.idUsuario)
    End Function

    Public Function ObtieneRejilla() As tsWPF.tsGridControl Implements tsWPF.IApLineas.ObtieneRejilla
        Return gc
    End Function

    Public Function ObtieneCampoIndice() As String Implements tsWPF.IApLineas.ObtieneCampoIndice
        ' Must match the key property name of colecciones.
        Return "idColeccion"
    End Function

End Class
