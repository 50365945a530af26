' Holds one tax withholding line (tax key, tax name and amount) tied to a parent record through
' IdComprobante. Column names exist twice. FieldNames exposes them as overridable instance
' properties, so a subclass can remap them but callers need an instance. DataBaseFieldName holds
' the same strings as constants for building query text.
Namespace Entity
    Public Class CLS_gRetencionesInfo
#Region " Property Definitions  "
        Public Property Id As Integer

        Public Property IdComprobante As Integer

        Public Property Clave_Impuesto As String

        Public Property impuesto As String

        Public Property importe As Decimal
#End Region
#Region " Metadata  "
        Public Class FieldNames ' Esta clase se usa en la clase "DataQueryHelper" y esta es extensiva.
            Public Overridable ReadOnly Property Id As String
                Get
                    ' Id maps to the NUM_DOC column rather than to one named Id.
                    Return "NUM_DOC"
                End Get
            End Property

            Public Overridable ReadOnly Property IdComprobante As String
                Get
                    Return "IdComprobante"
                End Get
            End Property

            Public Overridable ReadOnly Property Clave_Impuesto As String
                Get
                    Return "Clave_Impuesto"
                End Get
            End Property

            Public Overridable ReadOnly Property impuesto As String
                Get
                    Return "impuesto"
                End Get
            End Property

            Public Overridable ReadOnly Property importe As String
                Get
                    Return "importe"
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Each constant here equals the matching FieldNames property, so renaming a column means
        ''' changing both classes.
        ''' </summary>
        Public Class DataBaseFieldName ' Se utiliza para crear Querys
            Public Const Id = "NUM_DOC"
            Public Const IdComprobante = "IdComprobante"
            Public Const Clave_Impuesto = "Clave_Impuesto"
            Public Const impuesto = "impuesto"
            Public Const importe = "importe"
        End Class

#End Region

    End Class
End Namespace
