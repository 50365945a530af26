''' <summary>
''' Names of the employee queries; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class Empleados
    Public Const GET_COUNTEMPLOYEES As String = "GET_COUNTEMPLOYEES"
    Public Const GET_COUNTEMPLOYEES_ZALBENO As String = "GET_COUNTEMPLOYEES_ZALBENO"
    Public Const GET_EMPLEADOS As String = "GET_EMPLEADOS"
    Public Const GET_TOPEMPLOYEES As String = "GET_TOPEMPLOYEES"
    Public Const UPDATE_EMPLOYEES_ZALBENO As String = "UPDATE_EMPLOYEES_ZALBENO"
End Class
