' Working replacement for the maker's tsl5.Datos: the configuration, connection and session data
' that the program hands from screen to screen.
Namespace tsl5.Datos
    Public Class DatosConfiguracionCliente
        Public Property FechaHoraActualizacion As Date
    End Class

    Public Class DatosConexionCliente
        Public Property BasesDatos As New List(Of String)
    End Class

    Public Class DatosSesionCliente
        Public Property idGruboBD As Integer
        Public Property idGrupoMenu As Integer
        Public Property idUsuario As Integer
        Public Property IdSesion As Integer
    End Class
End Namespace
