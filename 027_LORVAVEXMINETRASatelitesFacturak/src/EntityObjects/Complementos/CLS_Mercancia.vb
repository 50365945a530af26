' Holds one goods line with its customs quantity, unit, unit value and dollar value, plus a list
' of CLS_DescripcionEspecifica details; the nested Fields constants give a string key for each
' scalar property.
Imports System.Collections.Generic
Namespace EntityObjects.Complementos
Public Class CLS_Mercancia

    Public Property Id As Integer

    Public Property NoIdentificacion As String = String.Empty

    Public Property FraccionArancelaria As String = String.Empty

    Public Property CantidadAduana As Decimal = 0

    Public Property UnidadAduana As String = String.Empty

    Public Property ValorUnitarioAduana As Decimal = 0

    Public Property ValorDolares As Decimal = 0

    ''' <summary>
    ''' Created empty with each instance, so callers can add items without a null check; unlike the
    ''' other properties, it has no Fields key.
    ''' </summary>
    Public Property DescripcionesEspecificas As New List(Of CLS_DescripcionEspecifica)

    Public Property OperacionId As Integer = 0

    Class Fields
        Public Const Id As String = "Id"
        Public Const NoIdentificacion As String = "NoIdentificacion"
        Public Const FraccionArancelaria As String = "FraccionArancelaria"
        Public Const CantidadAduana As String = "CantidadAduana"
        Public Const UnidadAduana As String = "UnidadAduana"
        Public Const ValorUnitarioAduana As String = "ValorUnitarioAduana"
        Public Const ValorDolares As String = "ValorDolares"
        Public Const OperacionId As String = "OperacionId"
    End Class

End Class

End Namespace
