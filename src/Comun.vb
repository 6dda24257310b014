' Works out which actions a user may take for a permission, builds the client for the MiroLia web
' service, and shows help messages, all through shared members so callers need no instance. Both
' ObtienePermisos overloads follow the same chain. User 1 is granted everything. Otherwise a
' per-user authorization row wins, then the user's group row, and with neither every flag is
' false. The overloads differ only in whether the permission is matched by its numeric id or by
' its code. The service client reads its endpoint address through the database context passed in,
' so that context must be usable and hold the configuration row.
Imports bdMiroLia
Imports tsWPF
Public Class Comun
    ''' <summary>
    ''' Shared client configuration, connection and session data, created once when the class is
    ''' first used and seen by every caller in the process.
    ''' </summary>
    Friend Shared dcfg As New tsl5.Datos.DatosConfiguracionCliente
    Friend Shared dcn As New tsl5.Datos.DatosConexionCliente
    Friend Shared dsc As New tsl5.Datos.DatosSesionCliente
    Friend Shared OtrosParametros As String = ""


    ''' <summary>
    ''' Looks up permissions by numeric id. With idPermiso Nothing it grants everything, so a screen
    ''' with no permission assigned stays fully usable.
    ''' </summary>
    Public Shared Function ObtienePermisos(ByVal bd As miroliaEntities, ByVal idPermiso As Integer?, ByVal idUsuario As Integer) As tsWPF.Permisos
        Dim RdoPermisos As tsWPF.Permisos = New tsWPF.Permisos()

        'Los Permisos se han estructurado en grupos de acceso
        'consultar,modificar y otros
        'El programador al incluir el boton asociado, utilizara la propiedad
        'IsEnabled para decidir sobre la activacion o no del boton

        'Pero mientras no tengamos los permisos definitivos
        'Desarrollo debe tener todos los permisos

        If idUsuario = 1 Then
            RdoPermisos.Consultar = True
            RdoPermisos.Eliminar = True
            RdoPermisos.Nuevos = True
            RdoPermisos.Otros = True
            RdoPermisos.Modificar = True
            RdoPermisos.Impresion = True

            Return RdoPermisos
        End If

        If idPermiso Is Nothing Then
            RdoPermisos.Consultar = True
            RdoPermisos.Eliminar = True
            RdoPermisos.Nuevos = True
            RdoPermisos.Otros = True
            RdoPermisos.Modificar = True
            RdoPermisos.Impresion = True

            Return RdoPermisos
        End If

        ' A user-specific authorization overrides the group one, because the group is consulted
        ' only when no row matches this user and permission.
        Dim BuscaAutorizacion = From a In bd.autorizacionesusuarios
                                Where a.permisos.idPermiso = idPermiso And
                                      a.idUsuario = idUsuario

        If BuscaAutorizacion.Count = 0 Then
            ' First throws if the user id has no row in usuarios, so an unknown user other than 1
            ' fails here instead of getting all flags false.
            Dim idGrupoUsuario As Integer = bd.usuarios.Where(Function(u) u.idUsuario = idUsuario).First.idGrupo

            Dim BuscaAutorizacionGrupo = From g In bd.autorizacionesgrupos
                            Where g.permisos.idPermiso = idPermiso And
                                  g.idGrupo = idGrupoUsuario

            ' With neither a user row nor a group row, every action is denied. Example: user 7 in
            ' group 3 with no rows for permission 12 gets all six flags False.
            If BuscaAutorizacionGrupo.Count = 0 Then
                RdoPermisos.Consultar = False
                RdoPermisos.Eliminar = False
                RdoPermisos.Nuevos = False
                RdoPermisos.Otros = False
                RdoPermisos.Modificar = False
                RdoPermisos.Impresion = False
            Else
                ' If several group rows match, only the first one returned is used, and the same
                ' holds for user rows below.
                RdoPermisos.Consultar = BuscaAutorizacionGrupo.First.PermitirConsultas
                RdoPermisos.Eliminar = BuscaAutorizacionGrupo.First.PermitirEliminaciones
                RdoPermisos.Nuevos = BuscaAutorizacionGrupo.First.PermitirNuevos
                RdoPermisos.Otros = BuscaAutorizacionGrupo.First.OtrosPermisos
                RdoPermisos.Modificar = BuscaAutorizacionGrupo.First.PermitirModificaciones
                RdoPermisos.Impresion = BuscaAutorizacionGrupo.First.PermitirImpresiones
            End If
        Else
            RdoPermisos.Consultar = BuscaAutorizacion.First.PermitirConsultas
            RdoPermisos.Eliminar = BuscaAutorizacion.First.PermitirEliminaciones
            RdoPermisos.Nuevos = BuscaAutorizacion.First.PermitirNuevos
            RdoPermisos.Otros = BuscaAutorizacion.First.OtrosPermisos
            RdoPermisos.Modificar = BuscaAutorizacion.First.PermitirModificaciones
            RdoPermisos.Impresion = BuscaAutorizacion.First.PermitirImpresiones
        End If

        Return RdoPermisos

    End Function
    ''' <summary>
    ''' Uses the same resolution as the id overload but matches on CodigoPermiso. There is no
    ''' grant-all shortcut for a missing permission here, so an unknown code leaves every flag False
    ''' for users other than 1.
    ''' </summary>
    Public Shared Function ObtienePermisos(ByVal bd As miroliaEntities, ByVal Codigo As String, ByVal idUsuario As Integer) As tsWPF.Permisos
        Dim RdoPermisos As tsWPF.Permisos = New tsWPF.Permisos()

        'Los Permisos se han estructurado en grupos de acceso
        'consultar,modificar y otros
        'El programador al incluir el boton asociado, utilizara la propiedad
        'IsEnabled para decidir sobre la activacion o no del boton

        'Pero mientras no tengamos los permisos definitivos
        'Desarrollo debe tener todos los permisos

        If idUsuario = 1 Then
            RdoPermisos.Consultar = True
            RdoPermisos.Eliminar = True
            RdoPermisos.Nuevos = True
            RdoPermisos.Otros = True
            RdoPermisos.Modificar = True
            RdoPermisos.Impresion = True

            Return RdoPermisos
        End If

        Dim BuscaAutorizacion = From a In bd.autorizacionesusuarios
                                Where (a.permisos.CodigoPermiso = Codigo) And
                                      a.idUsuario = idUsuario

        If BuscaAutorizacion.Count = 0 Then
            Dim idGrupoUsuario As Integer = bd.usuarios.Where(Function(u) u.idUsuario = idUsuario).First.idGrupo

            Dim BuscaAutorizacionGrupo = From g In bd.autorizacionesgrupos
                                         Where (g.permisos.CodigoPermiso = Codigo) And
                                               g.idGrupo = idGrupoUsuario

            If BuscaAutorizacionGrupo.Count = 0 Then
                RdoPermisos.Consultar = False
                RdoPermisos.Eliminar = False
                RdoPermisos.Nuevos = False
                RdoPermisos.Otros = False
                RdoPermisos.Modificar = False
                RdoPermisos.Impresion = False
            Else
                RdoPermisos.Consultar = BuscaAutorizacionGrupo.First.PermitirConsultas
                RdoPermisos.Eliminar = BuscaAutorizacionGrupo.First.PermitirEliminaciones
                RdoPermisos.Nuevos = BuscaAutorizacionGrupo.First.PermitirNuevos
                RdoPermisos.Otros = BuscaAutorizacionGrupo.First.OtrosPermisos
                RdoPermisos.Modificar = BuscaAutorizacionGrupo.First.PermitirModificaciones
                RdoPermisos.Impresion = BuscaAutorizacionGrupo.First.PermitirImpresiones
            End If
        Else
            RdoPermisos.Consultar = BuscaAutorizacion.First.PermitirConsultas
            RdoPermisos.Eliminar = BuscaAutorizacion.First.PermitirEliminaciones
            RdoPermisos.Nuevos = BuscaAutorizacion.First.PermitirNuevos
            RdoPermisos.Otros = BuscaAutorizacion.First.OtrosPermisos
            RdoPermisos.Modificar = BuscaAutorizacion.First.PermitirModificaciones
            RdoPermisos.Impresion = BuscaAutorizacion.First.PermitirImpresiones
        End If

        Return RdoPermisos
    End Function
    Public Shared Function ObtieneWCFServicioMirolia(ByVal bd As miroliaEntities) As servicioMirolia.ServiciosMiroLiaClient
        ' The endpoint address is the ValorAlfabeticoLargo of the enumeration with code
        ' CONF.URLALWCF. First throws if that row is missing, even on machines that end up using
        ' the default client.
        Dim RutadelWCF As String = (From x In bd.enumeraciones
                                        Where x.Codigo = "CONF.URLALWCF").First.ValorAlfabeticoLargo

        ' A basic HTTP binding with security mode None that accepts replies up to 2,097,152 bytes
        ' (2 × 1024 × 1024, i.e. 2 MiB); WCF rejects larger responses.
        Dim binding As New System.ServiceModel.BasicHttpBinding()
        binding.Security.Mode = System.ServiceModel.BasicHttpSecurityMode.None
        binding.MaxReceivedMessageSize = 2097152
        Dim Endpoint As System.ServiceModel.EndpointAddress = New System.ServiceModel.EndpointAddress(RutadelWCF)

        ' On the three listed machine names, compared in lower case, the parameterless constructor
        ' is used, which takes its binding and address from the application's configuration file.
        ' Every other machine uses the binding and database address built above.
        If My.Computer.Name.ToLower = "neptuno" Or My.Computer.Name.ToLower = "cerbero" Or My.Computer.Name.ToLower = "europa" Then

            Return New servicioMirolia.ServiciosMiroLiaClient
        Else
            Return New servicioMirolia.ServiciosMiroLiaClient(binding, Endpoint)
        End If
    End Function


    ''' <summary>
    ''' Shows the given code as the text of a DevExpress message box and looks nothing else up.
    ''' </summary>
    Public Shared Sub Ayuda(Codigo As String)
        DevExpress.Xpf.Core.DXMessageBox.Show(Codigo)
    End Sub


End Class
