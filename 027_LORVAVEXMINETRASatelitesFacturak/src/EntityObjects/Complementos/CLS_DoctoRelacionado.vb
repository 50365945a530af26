' Holds one related-document record as plain in-memory values, with a nested Fields class that
' supplies a name string for each value so other code can look values up by name. Every property
' is a simple get/set pair over a private backing field, with no validation, conversion or
' cross-checks, so callers own the meaning and format of each value. Most amounts and codes are
' kept as strings that start empty. Id, OperacionId and TipoCambioFactura are numeric and start at
' zero.
Imports System.Data.SqlClient

Namespace EntityObjects.Complementos

    Public Class CLS_DoctoRelacionado
        ''' <summary>
        ''' Name strings for the properties. ID maps to "NUM_DOC" rather than "Id", so code that
        ''' looks up the Id property by name must use Fields.ID, not the property name.
        ''' </summary>
        Public Class Fields
            Public Const ID As String = "NUM_DOC"
            Public Const IdDocumento As String = "IdDocumento"
            Public Const Serie As String = "Serie"
            Public Const Folio As String = "Folio"
            Public Const MonedaDR As String = "MonedaDR"
            Public Const TipoCambioDR As String = "TipoCambioDR"
            Public Const MetodoDePagoDR As String = "MetodoDePagoDR"
            Public Const NumParcialidad As String = "NumParcialidad"
            Public Const ImpSaldoAnt As String = "ImpSaldoAnt"
            Public Const ImpPagado As String = "ImpPagado"
            Public Const ImpSaldoInsoluto As String = "ImpSaldoInsoluto"
            Public Const OperacionId As String = "OperacionId"
            Public Const NoControl As String = "NoControl"
            Public Const ResidenciaFiscal As String = "ResidenciaFiscal"
            Public Const NumRegIdTrib As String = "NumRegIdTrib"
            Public Const PropinaAnt As String = "PropinaAnt"
            Public Const PropinaPagada As String = "PropinaPagada"
            Public Const PropinaInsoluto As String = "PropinaInsoluto"
            Public Const GranTotal As String = "GranTotal"
        End Class
        ''' <summary>
        ''' Integer key that is zero until assigned. Nothing here marks a record as unset, so zero
        ''' is the only sign that no key was given.
        ''' </summary>
        Private _Id As Integer = 0
        Public Property Id As Integer
            Get
                Return _Id
            End Get
            Set(ByVal value As Integer)
                _Id = value
            End Set
        End Property
        Private _IdDocumento As String = String.Empty
        Public Property IdDocumento As String
            Get
                Return _IdDocumento
            End Get
            Set(ByVal value As String)
                _IdDocumento = value
            End Set
        End Property
        Private _serie As String = String.Empty
        Public Property Serie As String
            Get
                Return _serie
            End Get
            Set(ByVal value As String)
                _serie = value
            End Set
        End Property
        Private _Folio As String = String.Empty
        Public Property Folio As String
            Get
                Return _Folio
            End Get
            Set(ByVal value As String)
                _Folio = value
            End Set
        End Property
        Private _MonedaDR As String = String.Empty
        Public Property MonedaDR As String
            Get
                Return _MonedaDR
            End Get
            Set(ByVal value As String)
                _MonedaDR = value
            End Set
        End Property
        ''' <summary>
        ''' Exchange rate kept as text and never parsed here. "1" and "1.000000" are stored exactly
        ''' as given and compare as different strings.
        ''' </summary>
        Private _TipoCambioDR As String = String.Empty
        Public Property TipoCambioDR As String
            Get
                Return _TipoCambioDR
            End Get
            Set(ByVal value As String)
                _TipoCambioDR = value
            End Set
        End Property
        Private _MetodoDePagoDR As String = String.Empty
        Public Property MetodoDePagoDR As String
            Get
                Return _MetodoDePagoDR
            End Get
            Set(ByVal value As String)
                _MetodoDePagoDR = value
            End Set
        End Property
        ''' <summary>
        ''' Instalment number kept as text, for example "2". Any arithmetic on it must parse it
        ''' first.
        ''' </summary>
        Private _NumParcialidad As String = String.Empty
        Public Property NumParcialidad As String
            Get
                Return _NumParcialidad
            End Get
            Set(ByVal value As String)
                _NumParcialidad = value
            End Set
        End Property
        ''' <summary>
        ''' ImpSaldoAnt, ImpPagado and ImpSaldoInsoluto are three independent strings, and the class
        ''' never checks that the first minus the second equals the third. For example, "100.00",
        ''' "40.00" and "60.00" are consistent only because the caller set them that way.
        ''' </summary>
        Private _ImpSaldoAnt As String = String.Empty
        Public Property ImpSaldoAnt As String
            Get
                Return _ImpSaldoAnt
            End Get
            Set(ByVal value As String)
                _ImpSaldoAnt = value
            End Set
        End Property
        Private _ImpPagado As String = String.Empty
        Public Property ImpPagado As String
            Get
                Return _ImpPagado
            End Get
            Set(ByVal value As String)
                _ImpPagado = value
            End Set
        End Property
        Private _ImpSaldoInsoluto As String = String.Empty
        Public Property ImpSaldoInsoluto As String
            Get
                Return _ImpSaldoInsoluto
            End Get
            Set(ByVal value As String)
                _ImpSaldoInsoluto = value
            End Set
        End Property
        ''' <summary>
        ''' Integer link value that starts at 0 like Id and is never checked against anything here.
        ''' </summary>
        Private _OperacionId As Integer = 0
        Public Property OperacionId As Integer
            Get
                Return _OperacionId
            End Get
            Set(ByVal value As Integer)
                _OperacionId = value
            End Set
        End Property
        ''' <summary>
        ''' Unlike the other string fields, this one has no initializer. NoControl therefore reads
        ''' Nothing until it is set, and callers that call string methods on it must handle that
        ''' case.
        ''' </summary>
        Private _NoControl As String
        Public Property NoControl As String
            Get
                Return _NoControl
            End Get
            Set(ByVal value As String)
                _NoControl = value
            End Set
        End Property
        ''' <summary>
        ''' ResidenciaFiscal and NumRegIdTrib start as empty strings like the other text values, so
        ''' an empty string is the only sign that they were never set.
        ''' </summary>
        Private _ResidenciaFiscal As String = String.Empty
        Public Property ResidenciaFiscal As String
            Get
                Return _ResidenciaFiscal
            End Get
            Set(ByVal value As String)
                _ResidenciaFiscal = value
            End Set
        End Property
        Private _NumRegIdTrib As String = String.Empty
        Public Property NumRegIdTrib As String
            Get
                Return _NumRegIdTrib
            End Get
            Set(ByVal value As String)
                _NumRegIdTrib = value
            End Set
        End Property
        ''' <summary>
        ''' Decimal rather than string, defaulting to 0. Unlike TipoCambioDR, it holds a numeric
        ''' value that needs no parsing before arithmetic.
        ''' </summary>
        Private _TipoCambioFactura As Decimal
        Public Property TipoCambioFactura As Decimal
            Get
                Return _TipoCambioFactura
            End Get
            Set(ByVal value As Decimal)
                _TipoCambioFactura = value
            End Set
        End Property

        ''' <summary>
        ''' PropinaAnt, PropinaPagada and PropinaInsoluto form a second previous/paid/remaining
        ''' trio. Like the ImpSaldo values, they are stored as independent strings with no
        ''' consistency check between them.
        ''' </summary>
        Private _PropinaAnt As String = String.Empty
        Public Property PropinaAnt As String
            Get
                Return _PropinaAnt
            End Get
            Set(ByVal value As String)
                _PropinaAnt = value
            End Set
        End Property

        ''' <summary>
        ''' GranTotal is set on its own. Nothing in this class derives it from the amount or Propina
        ''' values, so a caller that changes those must update it separately.
        ''' </summary>
        Private _GranTotal As String = String.Empty
        Public Property GranTotal As String
            Get
                Return _GranTotal
            End Get
            Set(ByVal value As String)
                _GranTotal = value
            End Set
        End Property

        Private _PropinaPagada As String = String.Empty
        Public Property PropinaPagada As String
            Get
                Return _PropinaPagada
            End Get
            Set(ByVal value As String)
                _PropinaPagada = value
            End Set
        End Property

        Private _PropinaInsoluto As String = String.Empty
        Public Property PropinaInsoluto As String
            Get
                Return _PropinaInsoluto
            End Get
            Set(ByVal value As String)
                _PropinaInsoluto = value
            End Set
        End Property

    End Class

End Namespace
