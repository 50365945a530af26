' Plain data holder for one pedimento case row, with no logic. The nested FieldNames constants
' give a string name for each property, and every name equals its property name except Id.
#Region "Imports"
#End Region

Namespace EntityObjects.DIOT

    Public Class CLS_CasosPedimento_Info

        Public Property Id As Integer
        Public Property Clave As String
        Public Property Patente As String
        Public Property Pedimento As String
        Public Property SeccionAduanera As String
        Public Property ClaveCaso As String
        Public Property IdentificadorCaso As String
        ''' <summary>
        ''' TipoPedimento is numeric (Double), while Clave, Patente and Pedimento are strings.
        ''' </summary>
        Public Property TipoPedimento As Double
        Public Property ComplementoCaso As String
        Public Property FechaValidacionPagoR As Date

        Public Class FieldNames
            ''' <summary>
            ''' The name for Id is Num_Doc, not Id, so anything keyed by this constant uses a
            ''' different name from the property.
            ''' </summary>
            Public Const Id As String = "Num_Doc"
            Public Const Clave As String = "Clave"
            Public Const Patente As String = "Patente"
            Public Const Pedimento As String = "Pedimento"
            Public Const SeccionAduanera As String = "SeccionAduanera"
            Public Const ClaveCaso As String = "ClaveCaso"
            Public Const IdentificadorCaso As String = "IdentificadorCaso"
            Public Const TipoPedimento As String = "TipoPedimento"
            Public Const ComplementoCaso As String = "ComplementoCaso"
            Public Const FechaValidacionPagoR As String = "FechaValidacionPagoR"
        End Class

    End Class

End Namespace
