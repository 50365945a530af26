' Holds a day count, a time held as a full DateTime, a start/end date range and an automatic
' on/off flag. Every FieldName constant equals its property's name.
Namespace Entities.Guardata
    Public Class CLS_MonitorWSLanteroInfo

        Public Class FieldName
            Public Const Dias As String = "Dias"
            Public Const Hora As String = "Hora"
            Public Const FechaInicio As String = "FechaInicio"
            Public Const FechaFin As String = "FechaFin"
            Public Const Automatico As String = "Automatico"

        End Class

        Public Property Dias As Integer

        Public Property Hora As DateTime

        Public Property FechaInicio As DateTime

        Public Property FechaFin As DateTime

        Public Property Automatico As Boolean

    End Class
End Namespace
