' Holds a record as a small tree of plain property holders. The top level has an Id, a Version and
' the EsBenefEfectDelCobro text, plus one CLS_NoBeneficiario and one CLS_Beneficiario sub-object.
' Every field starts with a default (Id 0, Version "1.0", empty strings, freshly created
' sub-objects), so a new instance can be read without null checks unless a setter is given
' Nothing. Each class pairs its properties with a nested Fields class of string keys. The keys do
' not always match the property names, so any mapping by name has to go through these constants.
Namespace EntityObjects.Complementos
Public Class CLS_PagosExtranjerosInfo
    Private _Id As Integer = 0
    Private _Version As String = "1.0"
    Private _EsBenefEfectDelCobro As String = String.Empty
    ''' <summary>
    ''' Both sub-objects are created here, so NoBeneficiario and Beneficiario are never Nothing on a
    ''' new instance. Code that fills only one of them still finds the other present, holding empty
    ''' strings.
    ''' </summary>
    Private _NoBeneficiario As New CLS_NoBeneficiario
    Private _Beneficiario As New CLS_Beneficiario

    Public Property Id() As Integer
        Get
            Return Me._Id
        End Get
        Set(ByVal value As Integer)
            Me._Id = value
        End Set
    End Property

    Public Property Version() As String
        Get
            Return Me._Version
        End Get
        Set(ByVal value As String)
            Me._Version = value
        End Set
    End Property

    Public Property EsBenefEfectDelCobro() As String
        Get
            Return Me._EsBenefEfectDelCobro
        End Get
        Set(ByVal value As String)
            Me._EsBenefEfectDelCobro = value
        End Set
    End Property

    Public Property NoBeneficiario() As CLS_NoBeneficiario
        Get
            Return Me._NoBeneficiario
        End Get
        Set(ByVal value As CLS_NoBeneficiario)
            Me._NoBeneficiario = value
        End Set
    End Property

    ''' <summary>
    ''' This property has no As clause, so its type is Object. Reading it yields an Object that
    ''' callers must cast to CLS_Beneficiario. A value assigned to it is converted to
    ''' CLS_Beneficiario when stored in the typed field, and anything not of that type fails at run
    ''' time with an InvalidCastException.
    ''' </summary>
    Public Property Beneficiario()
        Get
            Return Me._Beneficiario
        End Get
        Set(ByVal value)
            Me._Beneficiario = value

        End Set
    End Property

    Public Class CLS_Beneficiario
        Private _Rfc As String = String.Empty
        Private _Curp As String = String.Empty
        Private _NomDenRazSocB As String = String.Empty
        Private _ConceptoPago As String = String.Empty
        Private _DescripcionConcepto As String = String.Empty

        Public Property Rfc() As String
            Get
                Return Me._Rfc
            End Get
            Set(ByVal value As String)
                Me._Rfc = value
            End Set
        End Property

        Public Property Curp() As String
            Get
                Return Me._Curp
            End Get
            Set(ByVal value As String)
                Me._Curp = value
            End Set
        End Property


        Public Property NomDenRazSocB() As String
            Get
                Return Me._NomDenRazSocB
            End Get
            Set(ByVal value As String)
                Me._NomDenRazSocB = value
            End Set
        End Property

        Public Property ConceptoPago() As String
            Get
                Return Me._ConceptoPago
            End Get
            Set(ByVal value As String)
                Me._ConceptoPago = value
            End Set
        End Property

        Public Property DescripcionConcepto() As String
            Get
                Return Me._DescripcionConcepto
            End Get
            Set(ByVal value As String)
                Me._DescripcionConcepto = value
            End Set
        End Property

        ''' <summary>
        ''' ConceptoPago2 and DescripcionConcepto2 carry a 2 suffix, while CLS_NoBeneficiario uses 1
        ''' for the same property names. The suffixes keep the two sets of key strings distinct when
        ''' both are used together.
        ''' </summary>
        Public Class Fields
            Public Const Rfc = "rfc"
            Public Const Curp = "curp"
            Public Const NomDenRazSocB = "NomDenRazSocB"
            Public Const ConceptoPago = "ConceptoPago2"
            Public Const DescripcionConcepto = "DescripcionConcepto2"
        End Class
    End Class
    Public Class CLS_NoBeneficiario
        Private _PaisDeResidParaEfecFisc As String = String.Empty
        Private _ConceptoPago As String = String.Empty
        Private _DescripcionConcepto As String = String.Empty

        Public Property PaisDeResidParaEfecFisc() As String
            Get
                Return Me._PaisDeResidParaEfecFisc
            End Get
            Set(ByVal value As String)
                Me._PaisDeResidParaEfecFisc = value
            End Set
        End Property


        Public Property ConceptoPago() As String
            Get
                Return Me._ConceptoPago
            End Get
            Set(ByVal value As String)
                Me._ConceptoPago = value
            End Set
        End Property

        Public Property DescripcionConcepto() As String
            Get
                Return Me._DescripcionConcepto
            End Get
            Set(ByVal value As String)
                Me._DescripcionConcepto = value
            End Set
        End Property

        Public Class Fields
            Public Const PaisDeResidParaEfecFisc = "PaisDeResidParaEfecFisc"
            Public Const ConceptoPago = "ConceptoPago1"
            Public Const DescripcionConcepto = "DescripcionConcepto1"
        End Class
    End Class
    Public Class Fields
        ''' <summary>
        ''' Id is keyed as NUM_DOC rather than by its own name, the same key every record class in
        ''' this namespace uses for Id.
        ''' </summary>
        Public Const ID = "NUM_DOC"
        Public Const Version = "Version"
        Public Const EsBenefEfectDelCobro = "EsBenefEfectDelCobro"
    End Class
End Class
End Namespace
