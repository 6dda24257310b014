Namespace Enumeraciones
''' <summary>
''' Members are implicitly 0 and 1, so reordering them changes their values.
''' </summary>
Friend Enum EnumTiposFicheros
    COMIDAS
    DIETAS_MENSUALES
End Enum
End Namespace
