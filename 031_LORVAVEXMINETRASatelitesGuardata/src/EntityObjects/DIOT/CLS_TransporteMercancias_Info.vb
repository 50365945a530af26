' Holds one goods-transport record as plain get/set properties, with FieldNames supplying the
' column name for each property when the record is read from or written to a table. Nothing is
' validated or converted on assignment, so callers own any format rules for these values.
Namespace EntityObjects.DIOT
    Public  Class CLS_TransporteMercancias_Info

        ''' <summary>
        ''' Integer defaults to 0, so a record never given an Id reports 0.
        ''' </summary>
        Private _Id As Integer
        Public Property Id() As Integer
            Get
                Return _Id
            End Get
            Set(ByVal value As Integer)
                _Id = value
            End Set
        End Property

        Private _Clave As String
        Public Property Clave() As String
            Get
                Return _Clave
            End Get
            Set(ByVal value As String)
                _Clave = value
            End Set
        End Property

        Private _PatenteAduana As String
        Public Property PatenteAduana() As String
            Get
                Return _PatenteAduana
            End Get
            Set(ByVal value As String)
                _PatenteAduana = value
            End Set
        End Property

        Private _NumeroPedimento As String
        Public Property NumeroPedimento() As String
            Get
                Return _NumeroPedimento
            End Get
            Set(ByVal value As String)
                _NumeroPedimento = value
            End Set
        End Property

        Private _SeccionAduanera As String
        Public Property SeccionAduanera() As String
            Get
                Return _SeccionAduanera
            End Get
            Set(ByVal value As String)
                _SeccionAduanera = value
            End Set
        End Property

        Private _RFCTransportista As String
        Public Property RFCTransportista() As String
            Get
                Return _RFCTransportista
            End Get
            Set(ByVal value As String)
                _RFCTransportista = value
            End Set
        End Property

        Private _CURPTransportista As String
        Public Property CURPTransportista() As String
            Get
                Return _CURPTransportista
            End Get
            Set(ByVal value As String)
                _CURPTransportista = value
            End Set
        End Property

        Private _NombreTransportista As String
        Public Property NombreTransportista() As String
            Get
                Return _NombreTransportista
            End Get
            Set(ByVal value As String)
                _NombreTransportista = value
            End Set
        End Property

        Private _ClavePaísTransporte As String
        Public Property ClavePaísTransporte() As String
            Get
                Return _ClavePaísTransporte
            End Get
            Set(ByVal value As String)
                _ClavePaísTransporte = value
            End Set
        End Property

        Private _IdentificadorTransporte As String
        Public Property IdentificadorTransporte() As String
            Get
                Return _IdentificadorTransporte
            End Get
            Set(ByVal value As String)
                _IdentificadorTransporte = value
            End Set
        End Property

        ''' <summary>
        ''' DateTime is a value type, so an unassigned FechaPagoReal reads as DateTime.MinValue
        ''' rather than Nothing, and a missing date shows up as that value.
        ''' </summary>
        Private _FechaPagoReal As DateTime
        Public Property FechaPagoReal() As DateTime
            Get
                Return _FechaPagoReal
            End Get
            Set(ByVal value As DateTime)
                _FechaPagoReal = value
            End Set
        End Property

        ''' <summary>
        ''' Column names for each property, kept as constants so every reader and writer shares one
        ''' spelling; each name matches its property except Id.
        ''' </summary>
        Public Class FieldNames
            ''' <summary>
            ''' The Id property maps to the column Num_Doc, not Id, so renaming either side breaks
            ''' the mapping.
            ''' </summary>
            Public Const Id As String = "Num_Doc"
			Public Const Clave As String = "Clave"
			Public Const PatenteAduana As String = "PatenteAduana"
			Public Const NumeroPedimento As String = "NumeroPedimento"
			Public Const SeccionAduanera As String = "SeccionAduanera"
			Public Const RFCTransportista As String = "RFCTransportista"
			Public Const CURPTransportista As String = "CURPTransportista"
			Public Const NombreTransportista As String = "NombreTransportista"
			''' <summary>
			''' The accented í is part of both the property and the column name, so a lookup by this
			''' constant only matches a column spelled with the same accented character.
			''' </summary>
			Public Const ClavePaísTransporte As String = "ClavePaísTransporte"
			Public Const IdentificadorTransporte As String = "IdentificadorTransporte"
			Public Const FechaPagoReal As String = "FechaPagoReal"
        End Class

    End Class
End Namespace
