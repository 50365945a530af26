' Holds one log record of an import run: execution and completion times, a start/end date range,
' the file, the company RFC, a status and a message. FieldName pairs each property with its
' column, and Id is stored under NUM_DOC. The date properties are value types, so unset dates read
' as DateTime.MinValue, never Nothing.
Namespace Entities.Guardata
    Public Class CLS_BitacoraImportacion_Info

        Public Class FieldName
            Public Const Id As String = "NUM_DOC"
            Public Const FechaEjecucion As String = "FechaEjecucion"
            Public Const FechaTerminacion As String = "FechaTerminacion"
            Public Const FechaInicio As String = "FechaInicio"
            Public Const FechaFin As String = "FechaFin"
            Public Const FechaCreacion As String = "FechaCreacion"
            Public Const Archivo As String = "Archivo"
            Public Const RFCEmpresa As String = "RFCEmpresa"
            Public Const Status As String = "Status"
            Public Const Mensaje As String = "Mensaje"

        End Class

        ''' <summary>
        ''' Read from the NUM_DOC column, not from a column named Id.
        ''' </summary>
        Public Property Id As Integer

        Public Property FechaEjecucion As DateTime

        Public Property FechaTerminacion As DateTime

        Public Property FechaInicio As DateTime

        Public Property FechaFin As DateTime

        Public Property FechaCreacion As DateTime

        Public Property Archivo As String

        Public Property RFCEmpresa As String

        Public Property Status As String

        Public Property Mensaje As String

    End Class

End Namespace
