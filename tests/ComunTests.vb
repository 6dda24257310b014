Imports Xunit

''' <summary>
''' Tests Comun.ObtienePermisos by turning the six permission flags into an array and checking that
''' every flag is true. User 1 gets all flags for both a numeric and a text permission id, with
''' Nothing as the first argument. A null id grants everything to another user as well.
''' </summary>
Public Class ComunTests
    Private Shared Function Banderas(p As tsWPF.Permisos) As Boolean()
        Return {p.Consultar, p.Eliminar, p.Nuevos, p.Otros, p.Modificar, p.Impresion}
    End Function

    <Fact>
    Public Sub ElUsuario1TieneTodosLosPermisosSinConsultarLaBase()
        Assert.All(Banderas(Comun.ObtienePermisos(Nothing, CType(7, Integer?), 1)), Sub(b) Assert.True(b))
        Assert.All(Banderas(Comun.ObtienePermisos(Nothing, "AP.AUTORES", 1)), Sub(b) Assert.True(b))
    End Sub

    <Fact>
    Public Sub SinIdDePermisoSeConcedeTodo()
        Assert.All(Banderas(Comun.ObtienePermisos(Nothing, CType(Nothing, Integer?), 5)), Sub(b) Assert.True(b))
    End Sub
End Class
