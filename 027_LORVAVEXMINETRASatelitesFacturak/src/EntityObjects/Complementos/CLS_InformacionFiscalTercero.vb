' Holds an address as ten string properties that start empty, with FieldNames supplying a name
' string for each that matches its property name. Getters and setters only store and return the
' text, so no format is enforced. The backing field names differ in letter case between
' declarations and uses. This works because Visual Basic identifiers are not case-sensitive.
Imports System.Data.SqlClient

Namespace EntityObjects.Complementos

    Public Class CLS_InformacionFiscalTercero

        ''' <summary>
        ''' The strings "NoExterior" and "NoInterior" differ from the "NumeroExterior" and
        ''' "NumeroInterior" in CLS_Domicilio.Fields, so code that reads either class by name must
        ''' use that class's own constants.
        ''' </summary>
        Public Class FieldNames
            Public Const Calle As String = "Calle"
            Public Const CodigoPostal As String = "CodigoPostal"
            Public Const Colonia As String = "Colonia"
            Public Const Estado As String = "Estado"
            Public Const Localidad As String = "Localidad"
            Public Const Municipio As String = "Municipio"
            Public Const NoExterior As String = "NoExterior"
            Public Const NoInterior As String = "NoInterior"
            Public Const Pais As String = "Pais"
            Public Const Referencia As String = "Referencia"
        End Class

        Private _calle As String = String.Empty
        Public Property Calle As String
            Get
                Return Me._calle
            End Get
            Set(ByVal value As String)
                _calle = value
            End Set
        End Property

        ''' <summary>
        ''' Declared as _CodigoPostal but read and written below as _codigoPostal. Visual Basic
        ''' treats both spellings as this one field.
        ''' </summary>
        Private _CodigoPostal As String = String.Empty
        Public Property CodigoPostal As String
            Get
                Return Me._codigoPostal
            End Get
            Set(ByVal value As String)
                _codigoPostal = value
            End Set
        End Property

        Private _colonia As String = String.Empty
        Public Property Colonia As String
            Get
                Return Me._colonia
            End Get
            Set(ByVal value As String)
                ' _Colonia names the same field as _colonia, because identifier case is ignored.
                _Colonia = value
            End Set
        End Property

        Private _estado As String = String.Empty
        Public Property Estado As String
            Get
                Return Me._estado
            End Get
            Set(ByVal value As String)
                _estado = value
            End Set
        End Property

        Private _localidad As String = String.Empty
        Public Property Localidad As String
            Get
                Return Me._localidad
            End Get
            Set(ByVal value As String)
                _localidad = value
            End Set
        End Property

        Private _municipio As String = String.Empty
        Public Property Municipio As String
            Get
                Return Me._municipio
            End Get
            Set(ByVal value As String)
                _municipio = value
            End Set
        End Property

        ''' <summary>
        ''' _NoExterior is the field the property accesses as _noExterior. A difference in case
        ''' never creates a second field, so renaming it means changing every spelling together.
        ''' </summary>
        Private _NoExterior As String = String.Empty
        Public Property NoExterior As String
            Get
                Return Me._noExterior
            End Get
            Set(ByVal value As String)
                _noExterior = value
            End Set
        End Property

        Private _noInterior As String = String.Empty
        Public Property NoInterior As String
            Get
                Return Me._noInterior
            End Get
            Set(ByVal value As String)
                _noInterior = value
            End Set
        End Property

        ''' <summary>
        ''' Pais defaults to empty like the rest. Assigning Nothing replaces that default, so
        ''' readers may get Nothing afterwards.
        ''' </summary>
        Private _pais As String = String.Empty
        Public Property Pais As String
            Get
                Return Me._pais
            End Get
            Set(ByVal value As String)
                _pais = value
            End Set
        End Property

        Private _referencia As String = String.Empty
        Public Property Referencia As String
            Get
                Return Me._referencia
            End Get
            Set(ByVal value As String)
                _referencia = value
            End Set
        End Property

    End Class

End Namespace
