' Plain data holder for one contribution paid against a single fraccion of a pedimento, with no
' logic. FieldNames gives one string name per property, equal to the property name except Id.
#Region "Imports"
#End Region

Namespace EntityObjects.DIOT

    Public Class CLS_ContribucionesNivelPartida_Info

        Public Property Id As Integer
        Public Property Clave As String
        Public Property Patente As String
        Public Property Pedimento As String
        Public Property SeccionAduanera As String
        Public Property Fraccion As String
        ''' <summary>
        ''' SecuenciaFraccion, ClaveContribucion and FormaPago hold numbers, not strings, unlike
        ''' Fraccion above.
        ''' </summary>
        Public Property SecuenciaFraccion As Double
        Public Property ClaveContribucion As Double
        Public Property FormaPago As Double
        Public Property ImportePago As Double
        Public Property FechaPagoReal As Date

        Public Class FieldNames
            ''' <summary>
            ''' The name for Id is Num_Doc, as in the other DIOT info classes.
            ''' </summary>
            Public Const Id As String = "Num_Doc"
            Public Const Clave As String = "Clave"
            Public Const Patente As String = "Patente"
            Public Const Pedimento As String = "Pedimento"
            Public Const SeccionAduanera As String = "SeccionAduanera"
            Public Const Fraccion As String = "Fraccion"
            Public Const SecuenciaFraccion As String = "SecuenciaFraccion"
            Public Const ClaveContribucion As String = "ClaveContribucion"
            Public Const FormaPago As String = "FormaPago"
            Public Const ImportePago As String = "ImportePago"
            Public Const FechaPagoReal As String = "FechaPagoReal"
        End Class

    End Class

End Namespace
