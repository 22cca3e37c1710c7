''' <summary>
''' Contract for SQL-sourced invoice processing, run for one company or for several.
''' </summary>
Public Interface IFacturakGenericSQLInterfase
    Sub ProcessFacturas()
    Sub ProcessFacturasMultiEmpresa()
End Interface
