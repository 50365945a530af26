''' <summary>
''' Names of the Guardata reports; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class Reportes
    Public Const ComprobantesDuplicados As String = "ComprobantesDuplicados"
    Public Const GetFacturasPagosClientes As String = "GetFacturasPagosClientes"
    Public Const GetFacturasPagosProveedores As String = "GetFacturasPagosProveedores"
    Public Const GetFormatoDispBajas As String = "GetFormatoDispBajas"
    Public Const GetNominaExcel As String = "GetNominaExcel"
    Public Const GetRecibosPagosClientes As String = "GetRecibosPagosClientes"
    Public Const GetRecibosPagosProveedores As String = "GetRecibosPagosProveedores"
    Public Const NominasDuplicados As String = "NominasDuplicados"
    Public Const ResumenAnual As String = "ResumenAnual"
    Public Const ResumenMensual As String = "ResumenMensual"
    Public Const ResumenMensualCancelados As String = "ResumenMensualCancelados"
    Public Const ResumenuAnualPagosG As String = "ResumenuAnualPagosG"
End Class
