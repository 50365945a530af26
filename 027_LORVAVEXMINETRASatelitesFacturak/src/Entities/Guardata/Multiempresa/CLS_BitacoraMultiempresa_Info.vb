' Holds one run record with its counts and date range, plus a list of per-document detail rows,
' and pairs each level with a set of column-name constants. The constants in FieldName mirror the
' scalar property names one for one, except that both levels map Id to the column NUM_DOC. No
' constant exists for the details list, so that list is filled separately from the scalar columns.
Namespace Entities.Guardata.Multiempresa

    Public Class CLS_BitacoraMultiempresa_Info

        Public Property Id As Integer
        Public Property FechaEjecucion As DateTime
        Public Property FechaTerminacion As DateTime
        Public Property FechaInicio As DateTime
        Public Property FechaFin As DateTime
        Public Property RFC As String
        Public Property NumBuscados As Integer
        Public Property NumError As Integer
        Public Property NumImportados As Integer
        ''' <summary>
        ''' This is a public field rather than a property and has no initializer, so it is Nothing
        ''' until a caller assigns a list; check for Nothing before reading it.
        ''' </summary>
        Public details As List(Of detailsInfo)

        Public Class detailsInfo
            Public Property Id As Integer
            Public Property UUID As String
            Public Property FechaCreacion As DateTime
            Public Property RealizadoPor As String
            Public Property Archivo As String
            Public Property RFCEmpresa As String
            Public Property Status As String
            Public Property Mensaje As String

        End Class

        Public Class FieldName
            Public Const Id As String = "NUM_DOC"
            Public Const FechaEjecucion As String = "FechaEjecucion"
            Public Const FechaTerminacion As String = "FechaTerminacion"
            Public Const FechaInicio As String = "FechaInicio"
            Public Const FechaFin As String = "FechaFin"
            Public Const RFC As String = "RFC"
            Public Const NumBuscados As String = "NumBuscados"
            Public Const NumError As String = "NumError"
            Public Const NumImportados As String = "NumImportados"

            ''' <summary>
            ''' Column names for detailsInfo rows; here too Id maps to NUM_DOC rather than to its
            ''' own name.
            ''' </summary>
            Public Class Details
                Public Const Id As String = "NUM_DOC"
                Public Const UUID As String = "UUID"
                Public Const FechaCreacion As String = "FechaCreacion"
                Public Const RealizadoPor As String = "RealizadoPor"
                Public Const Archivo As String = "Archivo"
                Public Const RFCEmpresa As String = "RFCEmpresa"
                Public Const Status As String = "Status"
                Public Const Mensaje As String = "Mensaje"
            End Class
        End Class


    End Class

End Namespace
