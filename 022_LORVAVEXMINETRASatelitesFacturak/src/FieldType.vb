''' <summary>
''' Numbering starts at zero, so an unset value reads as Texto.
''' </summary>
Public Enum FieldType
    Texto
    Fecha
    Numero
    Clave
    SINO
End Enum
