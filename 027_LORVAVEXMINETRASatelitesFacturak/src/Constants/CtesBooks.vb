''' <summary>
''' Names of the books and values the accounting reads; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class CtesBooks
    Public Const BookCliente As String = "BookCliente"
    Public Const BusqAuxiliarProv As String = "BusqAuxiliarProv"
    Public Const DesdeCliente As String = "DesdeCliente"
    Public Const DesdeProveedores As String = "DesdeProveedores"
    Public Const NoPolizado As String = "NoPolizado"
    Public Const PolizasPolizaNombre As String = "PolizasPolizaNombre"
    Public Const SinDep As String = "SinDep"
End Class
