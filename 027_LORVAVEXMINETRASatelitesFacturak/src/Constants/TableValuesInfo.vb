Imports EmployeeField = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_EmployeeInfo.FieldName
Imports ClientField = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ClientInfo.FieldName

''' <summary>
''' Field names of the workers' (eTrabajador, a customers' book: its address) and employees' (eEmployee: the payroll
''' data) books that CLS_AdditionalComponentsBAL fills from a CFDI; the first commit lacks their declarations, so each
''' names the book's own field that takes the value written to it. The last names are the workers' book's fields that
''' its Guardata view shows. No book has a field for the generic-employee mark: it still holds its own name.
''' </summary>
Public NotInheritable Class TableValuesInfo
    Public Const CATALOG_EMPLOYEE_FLD_ACCOUNT_ATT As String = EmployeeField.Departamento
    Public Const CATALOG_EMPLOYEE_FLD_ADRESS As String = ClientField.Referencia
    Public Const CATALOG_EMPLOYEE_FLD_CITY As String = ClientField.Localidad
    Public Const CATALOG_EMPLOYEE_FLD_COLONY As String = ClientField.Colonia
    Public Const CATALOG_EMPLOYEE_FLD_CONTRACTO_FECHA_INICIO As String = EmployeeField.FechaInicioRelLaboral
    Public Const CATALOG_EMPLOYEE_FLD_CONTRACTO_ID As String = EmployeeField.TipoContrato
    Public Const CATALOG_EMPLOYEE_FLD_CONTRACTO_JORNADA_PAGO_FLD As String = EmployeeField.PeriodicidadPago
    Public Const CATALOG_EMPLOYEE_FLD_CONTRY As String = ClientField.Pais
    Public Const CATALOG_EMPLOYEE_FLD_COUNTY As String = ClientField.Municipio
    Public Const CATALOG_EMPLOYEE_FLD_ENTERPRISE_PATRONO_CODIGO As String = EmployeeField.RegistroPatronal
    Public Const CATALOG_EMPLOYEE_FLD_EXTERIO As String = ClientField.NoExterior
    Public Const CATALOG_EMPLOYEE_FLD_FISCAL_ID As String = EmployeeField.RFC
    Public Const CATALOG_EMPLOYEE_FLD_GENERIC_EMPLOYEE As String = "CATALOG_EMPLOYEE_FLD_GENERIC_EMPLOYEE"
    Public Const CATALOG_EMPLOYEE_FLD_INTERIO As String = ClientField.NoInterior
    Public Const CATALOG_EMPLOYEE_FLD_JORNADA_ID As String = EmployeeField.TipoJornada
    Public Const CATALOG_EMPLOYEE_FLD_NAME As String = EmployeeField.Nombre
    Public Const CATALOG_EMPLOYEE_FLD_NOMBRE_COMERCIAL As String = ClientField.NombreComercial
    Public Const CATALOG_EMPLOYEE_FLD_NOMINA_BANK_ACCOUNT_FED As String = EmployeeField.ClaveEntFed
    Public Const CATALOG_EMPLOYEE_FLD_NOMINA_BANK_ACCOUNT_NUMBER As String = EmployeeField.Banco
    Public Const CATALOG_EMPLOYEE_FLD_NOMINA_CURP_FLD As String = EmployeeField.Curp
    Public Const CATALOG_EMPLOYEE_FLD_NOMINA_NUM_CUENTA As String = EmployeeField.CuentaBancaria
    Public Const CATALOG_EMPLOYEE_FLD_NOMINA_RFC_ENTERPRISE As String = EmployeeField.RFCEmpresa
    Public Const CATALOG_EMPLOYEE_FLD_NOMINA_SALARY_ANTIGUEDAD_FLD As String = EmployeeField.Antiguedad
    Public Const CATALOG_EMPLOYEE_FLD_NOMINA_SALARY_APELLIDO_MATERNO As String = "ApellidoMaterno"
    Public Const CATALOG_EMPLOYEE_FLD_NOMINA_SALARY_APELLIDO_PATERNO As String = "ApellidoPaterno"
    Public Const CATALOG_EMPLOYEE_FLD_NOMINA_SALARY_BRUTO As String = EmployeeField.SalarioBaseCotApor
    Public Const CATALOG_EMPLOYEE_FLD_NOMINA_SALARY_DESCRIPTION_FLD As String = EmployeeField.Puesto
    Public Const CATALOG_EMPLOYEE_FLD_NOMINA_SALARY_DIARY_FLD As String = EmployeeField.SalarioDiarioIntegrado
    Public Const CATALOG_EMPLOYEE_FLD_NOMINA_SALARY_SEG_SOCIAL_FLD As String = EmployeeField.NumSeguridadSocial
    Public Const CATALOG_EMPLOYEE_FLD_NOMINA_SINDICALIZADO As String = EmployeeField.Sindicalizado
    Public Const CATALOG_EMPLOYEE_FLD_REGIMEN_FISCAL_CODE As String = EmployeeField.TipoRegimen
    Public Const CATALOG_EMPLOYEE_FLD_RIESGO_PUESTO As String = EmployeeField.RiesgoPuesto
    Public Const CATALOG_EMPLOYEE_FLD_SHORT_NAME As String = EmployeeField.NumEmpleado
    Public Const CATALOG_EMPLOYEE_FLD_STATE As String = ClientField.Estado
    Public Const CATALOG_EMPLOYEE_FLD_STREET As String = ClientField.Calle
    Public Const CATALOG_EMPLOYEE_FLD_ZIP As String = ClientField.CodigoPostal
End Class
