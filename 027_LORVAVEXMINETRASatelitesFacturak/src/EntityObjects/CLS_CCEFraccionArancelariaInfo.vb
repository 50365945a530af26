' Holds one tariff fraction catalogue row with its description, validity window, criterion, unit
' of measure and IMP and EXP values, all as strings, and FieldName gives the matching column
' names.
Namespace EntityObjects
    Public Class CLS_CCEFraccionArancelariaInfo
#Region " Property Definitions  "
        Public Property FraccionArancelaria As String

        Public Property Descripcion As String

        ''' <summary>
        ''' The validity dates are kept as raw strings with no parsing here, so any date comparison
        ''' must first convert them and cope with empty or malformed text.
        ''' </summary>
        Public Property FechaInicioVigencia As String

        Public Property FechaFinVigencia As String

        Public Property Criterio As String

        Public Property UnidadDeMedida As String

        Public Property IMP As String

        Public Property EXP As String

#End Region
#Region " Metadata  "
        Public Class FieldName ' Esta clase se usa en la clase "DataQueryHelper" y esta es extensiva.
            Public Const FraccionArancelaria = "FraccionArancelaria"
            Public Const Descripcion = "Descripcion"
            Public Const FechaInicioVigencia = "FechaInicioVigencia"
            Public Const FechaFinVigencia = "FechaFinVigencia"
            Public Const Criterio = "Criterio"
            Public Const UnidadDeMedida = "UnidadDeMedida"
            Public Const IMP = "IMP"
            Public Const EXP = "EXP"
        End Class

#End Region

    End Class
End Namespace
