' Plain data holder for one contribution paid for a whole pedimento. It has the same shape as the
' per-fraccion class, but without Fraccion and SecuenciaFraccion and with TipoPedimento added.
' FieldNames gives a name per property, equal to the property name except Id.
#Region "Imports"
#End Region

Namespace EntityObjects.DIOT

    Public Class CLS_ContribucionesPedimento_Info

        Public Property Id As Integer
        Public Property Clave As String
        Public Property Patente As String
        Public Property Pedimento As String
        Public Property SeccionAduanera As String
        ''' <summary>
        ''' The contribution codes and the amount below are Double values, not strings.
        ''' </summary>
        Public Property ClaveContribucion As Double
        Public Property FormaPago As Double
        Public Property ImportePago As Double
        Public Property TipoPedimento As Double
        Public Property FechaPagoReal As Date

        Public Class FieldNames
            ''' <summary>
            ''' Id maps to Num_Doc.
            ''' </summary>
            Public Const Id As String = "Num_Doc"
            Public Const Clave As String = "Clave"
            Public Const Patente As String = "Patente"
            Public Const Pedimento As String = "Pedimento"
            Public Const SeccionAduanera As String = "SeccionAduanera"
            Public Const ClaveContribucion As String = "ClaveContribucion"
            Public Const FormaPago As String = "FormaPago"
            Public Const ImportePago As String = "ImportePago"
            Public Const TipoPedimento As String = "TipoPedimento"
            Public Const FechaPagoReal As String = "FechaPagoReal"
        End Class

    End Class

End Namespace
