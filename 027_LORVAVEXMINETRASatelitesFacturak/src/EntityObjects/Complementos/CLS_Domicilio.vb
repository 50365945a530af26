' Holds a postal address as ten independent string properties, each starting as an empty string
' rather than Nothing, so a fresh instance can be read without null checks. The nested Fields
' class gives a name string for each property, and each constant's text matches its property name
' exactly, which lets code map names to properties one to one. There is no validation, trimming or
' formatting, so whatever text a caller assigns is returned unchanged.
Namespace EntityObjects.Complementos

    Public Class CLS_Domicilio
        ''' <summary>
        ''' Two of these names differ from the ones CLS_InformacionFiscalTercero uses:
        ''' NumeroExterior and NumeroInterior here, versus NoExterior and NoInterior there. Code
        ''' that handles both classes must use each class's own constants.
        ''' </summary>
        Public Class Fields
            Public Const Calle As String = "Calle"
            Public Const NumeroExterior As String = "NumeroExterior"
            Public Const NumeroInterior As String = "NumeroInterior"
            Public Const Colonia As String = "Colonia"
            Public Const Localidad As String = "Localidad"
            Public Const Referencia As String = "Referencia"
            Public Const Municipio As String = "Municipio"
            Public Const Estado As String = "Estado"
            Public Const Pais As String = "Pais"
            Public Const CodigoPostal As String = "CodigoPostal"
        End Class
        Private _Calle As String = String.Empty
        Public Property Calle As String
            Get
                Return _Calle
            End Get
            Set(ByVal value As String)
                _Calle = value
            End Set
        End Property
        ''' <summary>
        ''' Exterior and interior numbers are text, so values with letters or dashes, such as
        ''' "12-B", are kept exactly as typed.
        ''' </summary>
        Private _NumeroExterior As String = String.Empty
        Public Property NumeroExterior As String
            Get
                Return _NumeroExterior
            End Get
            Set(ByVal value As String)
                _NumeroExterior = value
            End Set
        End Property
        Private _NumeroInterior As String = String.Empty
        Public Property NumeroInterior As String
            Get
                Return _NumeroInterior
            End Get
            Set(ByVal value As String)
                _NumeroInterior = value
            End Set
        End Property
        Private _Colonia As String = String.Empty
        Public Property Colonia As String
            Get
                Return _Colonia
            End Get
            Set(ByVal value As String)
                _Colonia = value
            End Set
        End Property
        Private _Localidad As String = String.Empty
        Public Property Localidad As String
            Get
                Return _Localidad
            End Get
            Set(ByVal value As String)
                _Localidad = value
            End Set
        End Property
        Private _Referencia As String = String.Empty
        Public Property Referencia As String
            Get
                Return _Referencia
            End Get
            Set(ByVal value As String)
                _Referencia = value
            End Set
        End Property
        Private _Municipio As String = String.Empty
        Public Property Municipio As String
            Get
                Return _Municipio
            End Get
            Set(ByVal value As String)
                _Municipio = value
            End Set
        End Property
        Private _Estado As String = String.Empty
        Public Property Estado As String
            Get
                Return _Estado
            End Get
            Set(ByVal value As String)
                _Estado = value
            End Set
        End Property
        ''' <summary>
        ''' Assigning Nothing to any property replaces its empty default, so after an explicit
        ''' assignment readers can still get Nothing.
        ''' </summary>
        Private _Pais As String = String.Empty
        Public Property Pais As String
            Get
                Return _Pais
            End Get
            Set(ByVal value As String)
                _Pais = value
            End Set
        End Property
        ''' <summary>
        ''' A string keeps leading zeros, so a code that begins with 0 keeps that digit, which it
        ''' would lose if it were stored as a number.
        ''' </summary>
        Private _CodigoPostal As String = String.Empty
        Public Property CodigoPostal As String
            Get
                Return _CodigoPostal
            End Get
            Set(ByVal value As String)
                _CodigoPostal = value
            End Set
        End Property
    End Class

End Namespace
