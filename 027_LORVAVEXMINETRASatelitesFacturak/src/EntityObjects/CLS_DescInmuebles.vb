' Holds the description of one property as a plain data object: a nested class of column-name
' constants, twelve private fields each exposed through a pass-through property, and a set of
' CONST_ keys. No member holds logic, so whatever assigns a property decides its value, and the
' object checks nothing about it. Callers fill the object by setting properties in any order, and
' read them back unchanged.
Namespace EntityObjects


    ''' <summary>
    ''' The address and type of the property being sold. The columns are in DataBaseFieldName.
    ''' </summary>
    Public Class CLS_DescInmuebles

        ''' <summary>
        ''' Only constants live here. Every value equals its own constant name except ID, so a row
        ''' column can be found by writing DataBaseFieldName.X instead of a literal string.
        ''' </summary>
        Public Class DataBaseFieldName

            ''' <summary>
            ''' The ID property reads from the column "Num_Doc", not "ID". Code that matches columns
            ''' to property names by text will miss this one and must use the constant.
            ''' </summary>
            Public Const ID As String = "Num_Doc"
            Public Const TipoInmueble As String = "TipoInmueble"
            Public Const Calle As String = "Calle"
            ''' <summary>
            ''' The columns are NoExterior and NoInterior, whereas CLS_DeliveryInfo uses
            ''' NumeroExterior and NumeroInterior. Code that copies one address into the other must
            ''' map the names by hand.
            ''' </summary>
            Public Const NoExterior As String = "NoExterior"
            Public Const NoInterior As String = "NoInterior"
            Public Const Colonia As String = "Colonia"
            Public Const Localidad As String = "Localidad"
            Public Const Referencia As String = "Referencia"
            Public Const Municipio As String = "Municipio"
            Public Const Estado As String = "Estado"
            Public Const Pais As String = "Pais"
            Public Const CodigoPostal As String = "CodigoPostal"

        End Class

        ''' <summary>
        ''' Fields have no initializers. Unlike CLS_DeliveryInfo, every string here reads Nothing
        ''' until set and ID reads 0.
        ''' </summary>
        Private m_ID As Integer

        ''' <summary>
        ''' The property stores whatever it is given, so zero and negative values are accepted.
        ''' </summary>
        Public Property ID As Integer
            Get
                Return m_ID
            End Get
            Set(value As Integer)
                m_ID = value
            End Set
        End Property

        ''' <summary>
        ''' Free text with no check on allowed values.
        ''' </summary>
        Private m_TipoInmueble As String

        Public Property TipoInmueble As String
            Get
                Return m_TipoInmueble
            End Get
            Set(value As String)
                m_TipoInmueble = value
            End Set
        End Property

        Private m_Calle As String

        ''' <summary>
        ''' Like every string setter here, this stores the value exactly as passed, with no
        ''' trimming. Nothing and an empty string stay distinct, so a test for a blank address must
        ''' handle both.
        ''' </summary>
        Public Property Calle As String
            Get
                Return m_Calle
            End Get
            Set(value As String)
                m_Calle = value
            End Set
        End Property

        Private m_NoExterior As String

        Public Property NoExterior As String
            Get
                Return m_NoExterior
            End Get
            Set(value As String)
                m_NoExterior = value
            End Set
        End Property

        Private m_NoInterior As String

        ''' <summary>
        ''' The value stays Nothing when the column is not read, so callers building an address line
        ''' must handle it before concatenating.
        ''' </summary>
        Public Property NoInterior As String
            Get
                Return m_NoInterior
            End Get
            Set(value As String)
                m_NoInterior = value
            End Set
        End Property

        Private m_Colonia As String

        Public Property Colonia As String
            Get
                Return m_Colonia
            End Get
            Set(value As String)
                m_Colonia = value
            End Set
        End Property

        Private m_Localidad As String

        Public Property Localidad As String
            Get
                Return m_Localidad
            End Get
            Set(value As String)
                m_Localidad = value
            End Set
        End Property

        Private m_Referencia As String

        ''' <summary>
        ''' This is free text with no length limit in the code.
        ''' </summary>
        Public Property Referencia As String
            Get
                Return m_Referencia
            End Get
            Set(value As String)
                m_Referencia = value
            End Set
        End Property

        Private m_Municipio As String

        Public Property Municipio As String
            Get
                Return m_Municipio
            End Get
            Set(value As String)
                m_Municipio = value
            End Set
        End Property

        Private m_Estado As String

        Public Property Estado As String
            Get
                Return m_Estado
            End Get
            Set(value As String)
                m_Estado = value
            End Set
        End Property

        Private m_Pais As String

        Public Property Pais As String
            Get
                Return m_Pais
            End Get
            Set(value As String)
                m_Pais = value
            End Set
        End Property

        ''' <summary>
        ''' A string, so leading zeros in the postal code are kept.
        ''' </summary>
        Private m_CodigoPostal As String

        ''' <summary>
        ''' No length or digit check is made, so values such as "1234" or "ABC" are stored
        ''' unchanged.
        ''' </summary>
        Public Property CodigoPostal As String
            Get
                Return m_CodigoPostal
            End Get
            Set(value As String)
                m_CodigoPostal = value
            End Set
        End Property

        ''' <summary>
        ''' Each CONST_ value is its name with the prefix kept. For example, CONST_Calle holds
        ''' "CONST_Calle", not the column name "Calle", so these cannot stand in for
        ''' DataBaseFieldName constants. They are listed alphabetically, not in property order.
        ''' </summary>
        Public Const CONST_Calle As String = "CONST_Calle"
        Public Const CONST_CodigoPostal As String = "CONST_CodigoPostal"
        Public Const CONST_Colonia As String = "CONST_Colonia"
        Public Const CONST_Estado As String = "CONST_Estado"
        Public Const CONST_ID As String = "CONST_ID"
        Public Const CONST_Localidad As String = "CONST_Localidad"
        Public Const CONST_Municipio As String = "CONST_Municipio"
        Public Const CONST_NoExterior As String = "CONST_NoExterior"
        Public Const CONST_NoInterior As String = "CONST_NoInterior"
        Public Const CONST_Pais As String = "CONST_Pais"
        Public Const CONST_Referencia As String = "CONST_Referencia"
        Public Const CONST_TipoInmueble As String = "CONST_TipoInmueble"
    End Class

End Namespace
