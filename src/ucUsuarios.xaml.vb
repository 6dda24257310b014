Imports DevExpress.Xpf.Docking
Imports DevExpress.Xpf.Grid
Imports tsWPF

Public Class ucUsuarios
    Implements IApLineas
    ''' <summary>
    ''' Set only by ObtieneContexto, and read by EstableceDataContext and ObtienePermisos, so
    ''' ObtieneContexto must run before either of them.
    ''' </summary>
    Dim bd As bdMiroLia.miroliaEntities

#Region "Contrato IApLin"
    ''' <summary>
    ''' Título en el tab del control principal
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Titulo() As String Implements IApLineas.Titulo
        Get
            Return "Usuarios"
        End Get
    End Property

    ''' <summary>
    ''' Introduce los recordsets del contexto en el DataContext de los controles de la ventana
    ''' </summary>
    ''' <param name="DataContext">DataContext pasado por el sistema</param>
    ''' <remarks></remarks>
    Public Sub EstableceDataContext(ByRef DataContext As Object) Implements IApLineas.EstableceDataContext
        Try
            'Obtener la lista de usuarios
            Dim usuarios As List(Of bdMiroLia.usuarios)
            ' ToList runs the query here, so a database error is caught below and shown as a
            ' message instead of being raised later by the grid.
            usuarios = (From u In bd.usuarios Order By u.Nombre Select u).ToList

            ' DataContext is ByRef, so this replaces the caller's variable with the same list that
            ' the grid shows.
            DataContext = usuarios
            gc.ItemsSource = usuarios

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Tabla base para la clase CabLin
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>Debe contener el mismo valor que la clave de licencia</remarks>
    ReadOnly Property NombreTablaBase As String Implements IApLineas.NombreTablaBase
        Get
            Return "usuarios"
        End Get
    End Property

    ''' <summary>
    ''' Abre un UC de la misma clase en modo inserción
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Nuevo() Implements IApLineas.Nuevo
        Dim accdoc As dxwInicio

        Dim Uc As New ucUsuario
        accdoc = Window.GetWindow(Me)
        ' Passing Nothing as the record key is what opens the new control empty, for insertion;
        ' compare with the selected id passed in ApLineas_Enlazar.
        ApCabLin.AbrirUcCL(Uc, accdoc.grupodoc, Nothing, ApLineas.dcfg, ApLineas.dcn, 0, ApLineas.dsc, ApLineas.OtrosParametros, Nothing, True, Nothing)

    End Sub


    ''' <summary>
    ''' Propiedad para recibir el objeto ApLineas con las configuraciones de enlace desde la ventana
    ''' </summary>
    ''' <param name="ApLin">ApLineas con la configuración de enlaces</param>
    ''' <remarks></remarks>
    Public Sub EstableceApLin(ApLin As ApLineas) Implements IApLineas.EstableceApLin
        ' Assigning the WithEvents field moves the Handles ApLineas.Enlazar handler onto the new
        ' instance.
        ApLineas = ApLin
    End Sub

    ''' <summary>
    ''' Obtiene el contexto y lo asigna a la variable global de la clase cast con miroliaentities
    ''' </summary>
    ''' <param name="dcn">Cadena de conexión con la base de datos</param>
    ''' <returns>Contexto con el que trabajará la ventana</returns>
    ''' <remarks></remarks>
    Public Function ObtieneContexto(dcn As tsl5.Datos.DatosConexionCliente) As System.Data.Objects.ObjectContext Implements IApLineas.ObtieneContexto
        bd = bdMiroLia.Utilidades.NuevaConexion(dcn.BasesDatos(0))
        Return bd
    End Function

    ''' <summary>
    ''' Obtiene los permisos que se aplican al usuario para las acciones de la ventana
    ''' </summary>
    ''' <returns>Permisos para las acciones de la ventana para el usuario logeado</returns>
    ''' <remarks></remarks>
    Public Function ObtienePermisos() As Permisos Implements IApLineas.ObtienePermisos
        Return Comun.ObtienePermisos(bd, "AP.USUARIOS", ApLineas.dsc.idUsuario)
    End Function




    ''' <summary>
    ''' Obtiene la rejilla que se mostrará relacionada con la clase CabLin
    ''' </summary>
    ''' <returns>Control gridcontrol con la rejilla de la ventana</returns>
    ''' <remarks>Puede o no formar parte de un layoutcontrolitem</remarks>
    Public Function ObtieneRejilla() As tsGridControl Implements IApLineas.ObtieneRejilla
        Return gc
    End Function
#End Region


    Private WithEvents ApLineas As ApLineas

    ''' <summary>
    ''' Opens the first selected row, using the same idUsuario field that ObtieneCampoIndice reports
    ''' as the key.
    ''' </summary>
    Private Sub ApLineas_Enlazar(Celda As DevExpress.Xpf.Grid.EditGridCellData, Defecto As Boolean) Handles ApLineas.Enlazar
        Dim accdoc As dxwInicio
        'Localiza el usuario seleccionado en la rejilla
        Dim IdUsuario As Integer = gc.SelectedItems(0).idUsuario
        'Abrir usuario
        Dim ucUsu As New ucUsuario
        accdoc = Window.GetWindow(Me)
        ApCabLin.AbrirUcCL(ucUsu, accdoc.grupodoc, Nothing, ApLineas.dcfg, ApLineas.dcn, 0, ApLineas.dsc,
                           ApLineas.OtrosParametros, IdUsuario, True, Nothing)
    End Sub

    Public Function ObtieneCampoIndice() As String Implements IApLineas.ObtieneCampoIndice
        ' Must name the key property read in ApLineas_Enlazar.
        Return "idUsuario"
    End Function
End Class
