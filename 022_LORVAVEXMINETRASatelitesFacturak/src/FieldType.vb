''' <summary>
''' Numbering starts at zero, so an unset value reads as Texto.
''' </summary>
Public Enum FieldType
    Texto
    Fecha
    Numero
    Clave
    SINO
    ' The same kinds under the names the book-field callers use (values as the framework's ModEnums.FieldType)
    Text = Texto
    [String] = Texto
    TextType = Texto
    Caracter = Texto
    CharacterValue = Texto
    Numeric = Numero
    Numerico = Numero
    CurrencyType = Numero
    [Integer] = Numero
    Int32 = Numero
    IntNumericValue = Numero
    DateTime = Fecha
    Bit = SINO
End Enum
