' The program's own data model: helpers that open the context and hash the keys of the web links.
Public Class Utilidades
    Public Shared Function ObtieneCBD() As String
        Return System.Configuration.ConfigurationManager.ConnectionStrings("miroliaEntities").ConnectionString
    End Function

    Public Shared Function NuevaConexion(cadena As String) As miroliaEntities
        Return New miroliaEntities(cadena)
    End Function

    Public Shared Function ClaveSHA1(texto As String) As String
        Return tsl5.crypt.SHA1(texto)
    End Function
End Class
