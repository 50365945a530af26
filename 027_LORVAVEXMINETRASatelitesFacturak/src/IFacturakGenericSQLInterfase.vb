''' <summary>
''' Declares a contract with two parameterless subs, ProcessFacturas and
''' ProcessFacturasMultiEmpresa.
''' </summary>
Public Interface IFacturakGenericSQLInterfase
    Sub ProcessFacturas()
    Sub ProcessFacturasMultiEmpresa()
End Interface
