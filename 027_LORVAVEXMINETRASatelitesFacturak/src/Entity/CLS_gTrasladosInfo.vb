' Holds one tax transfer line (tax key, tax name, factor type, rate and amount) tied to a parent
' record through IdComprobante. FieldNames returns each column name from an overridable instance
' property, letting a subclass remap names. DataBaseFieldName repeats the same strings as
' constants for query text, so the two lists have to match.
Namespace Entity
    Public Class CLS_gTrasladosInfo
#Region " Property Definitions  "
        Public Property Id As Integer

        Public Property IdComprobante As Integer

        Public Property Clave_Impuesto As String

        Public Property impuesto As String

        Public Property TipoFactor As String

        ''' <summary>
        ''' tasa and importe are Decimal, so rates and amounts keep exact decimal digits instead of
        ''' binary floating-point rounding.
        ''' </summary>
        Public Property tasa As Decimal

        Public Property importe As Decimal
#End Region
#Region " Metadata  "
        Public Class FieldNames ' Esta clase se usa en la clase "DataQueryHelper" y esta es extensiva.
            Public Overridable ReadOnly Property Id As String
                Get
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

            Public Overridable ReadOnly Property TipoFactor As String
                Get
                    ' Unlike the property name, this column name contains a space, so any SQL text
                    ' built from it needs the name delimited.
                    Return "Tipo Factor"
                End Get
            End Property

            Public Overridable ReadOnly Property tasa As String
                Get
                    Return "tasa"
                End Get
            End Property

            Public Overridable ReadOnly Property importe As String
                Get
                    Return "importe"
                End Get
            End Property

        End Class

        Public Class DataBaseFieldName ' Se utiliza para crear Querys
            ''' <summary>
            ''' As in FieldNames, Id maps to NUM_DOC rather than to a column named Id, and
            ''' TipoFactor below keeps the same spaced name.
            ''' </summary>
            Public Const Id = "NUM_DOC"
            Public Const IdComprobante = "IdComprobante"
            Public Const Clave_Impuesto = "Clave_Impuesto"
            Public Const impuesto = "impuesto"
            Public Const TipoFactor = "Tipo Factor"
            Public Const tasa = "tasa"
            Public Const importe = "importe"
        End Class

#End Region

    End Class
End Namespace
