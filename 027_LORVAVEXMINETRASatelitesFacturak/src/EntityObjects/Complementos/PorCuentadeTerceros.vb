' Defines CLS_Parte and CLS_PorCuentadeTercerosInfo. CLS_Parte is an item with quantity, unit
' value, amount, description, unit and a list of CLS_InformacionAduanera.
' CLS_PorCuentadeTercerosInfo is a record that holds an RFC, a name, tax information, taxes, a
' CuentaPredial and a list of CLS_Parte items. Parts are reached through the record's Parte list
' and also carry IDPagoTercero, the same key CLS_RetencionTerceros uses. In the record, Aduana
' starts as Nothing, while every other reference field is created or set to an empty string with
' the instance. Both classes expose their keys through FieldNames, with Id keyed as NUM_DOC.
Namespace EntityObjects.Complementos
Public Class CLS_Parte
    Private _Id As Integer
    ''' <summary>
    ''' Nothing on a Decimal yields 0D, so Cantidad, Importe and ValorUnitario all read 0 on a new
    ''' instance.
    ''' </summary>
    Private _Cantidad As Decimal = Nothing
    Private _Descripcion As String = String.Empty
    ''' <summary>
    ''' Importe is stored on its own and is not computed from Cantidad and ValorUnitario. Setting
    ''' Cantidad to 2 and ValorUnitario to 5 leaves Importe at 0 until it is assigned.
    ''' </summary>
    Private _Importe As Decimal = Nothing
    Private _NoIdentificacion As String = String.Empty
    Private _Unidad As String = String.Empty
    Private _ValorUnitario As Decimal = Nothing
    ''' <summary>
    ''' The list is created empty so callers can add entries directly. The setter can replace it
    ''' with another list or with Nothing.
    ''' </summary>
    Private _InformacionAduanera As List(Of CLS_InformacionAduanera) = New List(Of CLS_InformacionAduanera)
    Private _IDPagoTercero As Integer

    Public Property Id() As Integer
        Get
            Return Me._Id
        End Get
        Set(ByVal value As Integer)
            Me._Id = value
        End Set
    End Property


    Public Property Cantidad() As Decimal
        Get
            Return Me._Cantidad
        End Get
        Set(ByVal value As Decimal)
            Me._Cantidad = value
        End Set
    End Property


    Public Property Descripcion() As String
        Get
            Return Me._Descripcion
        End Get
        Set(ByVal value As String)
            Me._Descripcion = value
        End Set
    End Property


    Public Property Importe() As Decimal
        Get
            Return Me._Importe
        End Get
        Set(ByVal value As Decimal)
            Me._Importe = value
        End Set
    End Property


    Public Property NoIdentificacion() As String
        Get
            Return Me._NoIdentificacion
        End Get
        Set(ByVal value As String)
            Me._NoIdentificacion = value
        End Set
    End Property


    Public Property Unidad() As String
        Get
            Return Me._Unidad
        End Get
        Set(ByVal value As String)
            Me._Unidad = value
        End Set
    End Property


    Public Property ValorUnitario() As Decimal
        Get
            Return Me._ValorUnitario
        End Get
        Set(ByVal value As Decimal)
            Me._ValorUnitario = value
        End Set
    End Property


    Public Property InformacionAduanera() As List(Of CLS_InformacionAduanera)
        Get
            Return Me._InformacionAduanera
        End Get
        Set(ByVal value As List(Of CLS_InformacionAduanera))
            Me._InformacionAduanera = value
        End Set
    End Property

    Public Property IDPagoTercero As Integer
        Get
            Return _IDPagoTercero
        End Get
        Set(ByVal value As Integer)
            _IDPagoTercero = value
        End Set
    End Property

    ''' <summary>
    ''' InformacionAduanera has no key here; only the scalar properties do.
    ''' </summary>
    Public Class FieldNames
        Public Const Id = "NUM_DOC"
        Public Const Cantidad = "Cantidad"
        Public Const Descripcion = "Descripcion"
        Public Const Importe = "Importe"
        Public Const NoIdentificacion = "NoIdentificacion"
        Public Const Unidad = "Unidad"
        Public Const ValorUnitario = "ValorUnitario"
        Public Const IDPagoTercero = "IDPagoTercero"

    End Class
End Class

''' <summary>
''' Version defaults to "1.0" and Id to 0, matching the other record classes in this namespace.
''' </summary>
Public Class CLS_PorCuentadeTercerosInfo
    Private _Id As Integer = 0
    Private _Version As String = "1.0"
    Private _RFC As String = String.Empty
    Private _Nombre As String = String.Empty
    Private _InformacionTercero As New CLS_InformacionFiscalTercero
    Private _Impuestos As New CLS_ImpuestosTerceros
    ''' <summary>
    ''' Unlike the neighbouring fields, _Aduana has no New, so Aduana reads Nothing until assigned.
    ''' Callers must check it before using its members.
    ''' </summary>
    Private _Aduana As CLS_InformacionAduanera
    ''' <summary>
    ''' Parte starts as an empty list. Each CLS_Parte added here keeps its own IDPagoTercero, which
    ''' this class neither sets nor checks.
    ''' </summary>
    Private _Parte As New List(Of CLS_Parte)
    Private _CuentaPredial As New CLS_CuentaPredial
    ''' <summary>
    ''' These three identifiers have no initializer and so start at 0, the same value given
    ''' explicitly to Id.
    ''' </summary>
    Private _OperacionId As Integer
    Private _OperacionBookId As Integer
    Private _ConceptoId As Integer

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

    Public Property RFC() As String
        Get
            Return Me._RFC
        End Get
        Set(ByVal value As String)
            Me._RFC = value
        End Set
    End Property


    Public Property Nombre() As String
        Get
            Return Me._Nombre
        End Get
        Set(ByVal value As String)
            Me._Nombre = value
        End Set
    End Property


    Public Property InformacionTercero() As CLS_InformacionFiscalTercero
        Get
            Return Me._InformacionTercero
        End Get
        Set(ByVal value As CLS_InformacionFiscalTercero)
            Me._InformacionTercero = value
        End Set
    End Property


    Public Property Impuestos() As CLS_ImpuestosTerceros
        Get
            Return Me._Impuestos
        End Get
        Set(ByVal value As CLS_ImpuestosTerceros)
            Me._Impuestos = value
        End Set
    End Property


    Public Property Aduana() As CLS_InformacionAduanera
        Get
            Return Me._Aduana
        End Get
        Set(ByVal value As CLS_InformacionAduanera)
            Me._Aduana = value
        End Set
    End Property


    Public Property Parte() As List(Of CLS_Parte)
        Get
            Return Me._Parte
        End Get
        Set(ByVal value As List(Of CLS_Parte))
            Me._Parte = value
        End Set
    End Property


    Public Property CuentaPredial() As CLS_CuentaPredial
        Get
            Return Me._CuentaPredial
        End Get
        Set(ByVal value As CLS_CuentaPredial)
            Me._CuentaPredial = value
        End Set
    End Property

    Public Property OperacionId() As Integer
        Get
            Return Me._OperacionId
        End Get
        Set(ByVal value As Integer)
            Me._OperacionId = value
        End Set
    End Property
    Public Property OperacionBookId() As Integer
        Get
            Return Me._OperacionBookId
        End Get
        Set(ByVal value As Integer)
            Me._OperacionBookId = value
        End Set
    End Property
    Public Property ConceptoId() As Integer
        Get
            Return Me._ConceptoId
        End Get
        Set(ByVal value As Integer)
            Me._ConceptoId = value
        End Set
    End Property

    ''' <summary>
    ''' Keys cover only the scalar properties. InformacionTercero, Impuestos, Aduana, Parte and
    ''' CuentaPredial have no entry here.
    ''' </summary>
    Public Class FieldNames
        Public Const ID = "NUM_DOC"
        Public Const Version = "Version"
        Public Const RFC = "RFC"
        Public Const Nombre = "Nombre"
        Public Const OperacionId = "OperacionId"
        Public Const OperacionBookId = "OperacionBookId"
        Public Const ConceptoId = "ConceptoId"
    End Class
End Class
End Namespace
