' Defines the kinds of file field and turns them into id and description pairs for display.
Namespace Enumeraciones
Public Enum EnumTiposFicheros
    Cadena_de_Texto = 1
    GUID = 2
    Telefono = 3
    Fecha = 4
    Numerico_Entero = 5
End Enum

Public Class TipoFichero
    Public Property id As Int32
    Public Property Descripcion As String
End Class

Friend Class Utilidades
    Friend Shared Function ListadoTipoFicheros() As List(Of TipoFichero)
        Dim retorno As New List(Of TipoFichero)

        For Each TipoFichero As EnumTiposFicheros In [Enum].GetValues(GetType(GestionMirolia.Enumeraciones.EnumTiposFicheros))
            ' Each enum member becomes one entry: Numerico_Entero gives id 5 and the description
            ' "Numerico Entero".
            retorno.Add(New TipoFichero With {.id = CInt(TipoFichero), .Descripcion = TipoFichero.ToString.Replace("_", " ")})
        Next

        Return retorno
    End Function
End Class

End Namespace
