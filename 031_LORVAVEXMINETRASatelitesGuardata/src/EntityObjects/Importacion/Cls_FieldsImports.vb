' Defines three import records: one for an item that failed to import, one for a field-mapping
' header, and one for each field pair inside that header. CLS_FieldsImport_Info carries its pairs
' as a list of CLS_FieldsImportDetail_Info in Detalle, while each class's nested FieldNames gives
' the column name for its scalar properties. All three are plain holders with no checks, so
' filling and saving them is left to callers.
Namespace EntityObjects.Importacion
    ''' <summary>
    ''' Records one item that could not be imported: its UUID, when the attempt happened, both the
    ''' XML's path and its full text, and the error text.
    ''' </summary>
    Public Class CLS_FailsImport_Info
        Private _ID As Integer
        Public Property ID() As Integer
            Get
                Return _ID
            End Get
            Set(ByVal value As Integer)
                _ID = value
            End Set
        End Property

        Private _UUID As String
        Public Property UUID() As String
            Get
                Return _UUID
            End Get
            Set(ByVal value As String)
                _UUID = value
            End Set
        End Property

        ''' <summary>
        ''' Date is a value type, so DateImport reads as Date.MinValue until assigned.
        ''' </summary>
        Private _DateImport As Date
        Public Property DateImport() As Date
            Get
                Return _DateImport
            End Get
            Set(ByVal value As Date)
                _DateImport = value
            End Set
        End Property
        
        Private _XmlPath As String
        Public Property XmlPath() As String
            Get
                Return _XmlPath
            End Get
            Set(ByVal value As String)
                _XmlPath = value
            End Set
        End Property

        Private _XmlContent As String
        Public Property XmlContent() As String
            Get
                Return _XmlContent
            End Get
            Set(ByVal value As String)
                _XmlContent = value
            End Set
        End Property

        Private _ErrorMessage As String
        Public Property ErrorMessage() As String
            Get
                Return _ErrorMessage
            End Get
            Set(ByVal value As String)
                _ErrorMessage = value
            End Set
        End Property

        Public Class FieldNames
            ''' <summary>
            ''' ID maps to the column NUM_DOC rather than ID, the same key name
            ''' CLS_FieldsImport_Info uses.
            ''' </summary>
            Public Const ID As String = "NUM_DOC"
            Public Const UUID As String = "UUID"
            Public Const DateImport As String = "DateImport"
            Public Const XmlPath As String = "XmlPath"
            Public Const XmlContent As String = "XmlContent"
            Public Const ErrorMessage As String = "ErrorMessage"
        End Class
    End Class

    Public Class CLS_FieldsImport_Info
        Private _ID As Integer
        Public Property ID() As Integer
            Get
                Return _ID
            End Get
            Set(ByVal value As Integer)
                _ID = value
            End Set
        End Property
        Private _Producto As String
        Public Property Producto() As String
            Get
                Return _Producto
            End Get
            Set(ByVal value As String)
                _Producto = value
            End Set
        End Property

        Private _BookOrigen As String
        Public Property BookOrigen() As String
            Get
                Return _BookOrigen
            End Get
            Set(ByVal value As String)
                _BookOrigen = value
            End Set
        End Property

        Private _BookDestino As String
        Public Property BookDestino() As String
            Get
                Return _BookDestino
            End Get
            Set(ByVal value As String)
                _BookDestino = value
            End Set
        End Property

        Private _BookDestinoInterno As String
        Public Property BookDestinoInterno() As String
            Get
                Return _BookDestinoInterno
            End Get
            Set(ByVal value As String)
                _BookDestinoInterno = value
            End Set
        End Property
        ''' <summary>
        ''' Starts as Nothing because the class never creates the list, so a caller must assign one
        ''' before adding pairs or iterating.
        ''' </summary>
        Private _Detalle As List(Of CLS_FieldsImportDetail_Info)
        Public Property Detalle() As List(Of CLS_FieldsImportDetail_Info)
            Get
                Return _Detalle
            End Get
            Set(ByVal value As List(Of CLS_FieldsImportDetail_Info))
                _Detalle = value
            End Set
        End Property

        ''' <summary>
        ''' No constant exists for Detalle, so the pair list is not addressed through these column
        ''' names; only the five scalar properties are.
        ''' </summary>
        Public Class FieldNames
            Public Const ID As String = "NUM_DOC"
            Public Const Producto As String = "Producto"
            Public Const BookOrigen As String = "BookOrigen"
            Public Const BookDestino As String = "BookDestino"
            Public Const BookDestinoInterno As String = "BookDestinoInterno"
        End Class
    End Class

    ''' <summary>
    ''' One source-to-destination field pair; it has no ID of its own and is tied to its header only
    ''' by sitting in that header's Detalle list.
    ''' </summary>
    Public Class CLS_FieldsImportDetail_Info

        Private _CampoOrigen As String
        Public Property CampoOrigen() As String
            Get
                Return _CampoOrigen
            End Get
            Set(ByVal value As String)
                _CampoOrigen = value
            End Set
        End Property

        Private _CampoDestino As String
        Public Property CampoDestino() As String
            Get
                Return _CampoDestino
            End Get
            Set(ByVal value As String)
                _CampoDestino = value
            End Set
        End Property

        ''' <summary>
        ''' TipoCampo and Parametro are free strings; nothing here restricts their values.
        ''' </summary>
        Private _TipoCampo As String
        Public Property TipoCampo() As String
            Get
                Return _TipoCampo
            End Get
            Set(ByVal value As String)
                _TipoCampo = value
            End Set
        End Property

        Private _Parametro As String
        Public Property Parametro() As String
            Get
                Return _Parametro
            End Get
            Set(ByVal value As String)
                _Parametro = value
            End Set
        End Property

        Public Class FieldNames
            Public Const CampoOrigen As String = "CampoOrigen"
            Public Const CampoDestino As String = "CampoDestino"
            Public Const TipoCampo As String = "TipoCampo"
            Public Const Parametro As String = "Parametro"
        End Class
    End Class
End Namespace
