Imports Xunit

''' <summary>
''' Checks that ListadoTipoFicheros returns ids 1 to 5 in order, each paired with its spaced-out
''' description at the same position.
''' </summary>
Public Class EnumeracionesTests
    <Fact>
    Public Sub ListadoTipoFicherosDaLosCincoTiposConEspacios()
        Dim lista = Enumeraciones.Utilidades.ListadoTipoFicheros()
        Assert.Equal({1, 2, 3, 4, 5}, lista.Select(Function(t) t.id))
        Assert.Equal({"Cadena de Texto", "GUID", "Telefono", "Fecha", "Numerico Entero"}, lista.Select(Function(t) t.Descripcion))
    End Sub
End Class
