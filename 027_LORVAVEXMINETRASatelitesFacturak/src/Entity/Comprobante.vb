' Entity classes for CFDI (Mexican electronic invoice) data: each holds one database row as plain
' properties, and its nested classes give the column names for those properties. CLS_Retencion and
' CLS_Traslado hold a withheld or a transferred tax, and CLS_gCFDIRelacionadoInfo holds a related
' invoice's UUID. These three have Id mapped to column NUM_DOC and OperacionId to its own column.
' CLS_gComprobanteDetalleInfo holds one invoice line, with its flattened transferred and withheld
' tax columns and an optional list of tax objects. No member validates or computes anything:
' getters return exactly what was last set, and every column name is a fixed string literal.
Namespace Entity
''' <summary>
''' Withheld tax row. Impuesto and Importe are kept as text here, so any arithmetic on Importe needs
''' an explicit conversion, and it fails on an empty string.
''' </summary>
Public Class CLS_Retencion
    ''' <summary>
    ''' Starts at 0 until assigned. Its column is NUM_DOC, not "ID", so use FieldNames.ID or
    ''' Fields.ID rather than the property name when building SQL or reading a DataRow.
    ''' </summary>
    Private _ID As Integer = 0

    Public Property Id() As Integer
        Get
            Return Me._ID
        End Get
        Set(ByVal value As Integer)
            Me._ID = value
        End Set
    End Property

    ''' <summary>
    ''' The initializer makes a new instance return String.Empty rather than Nothing. The setter
    ''' still accepts Nothing, so code that trims or parses the value after an explicit assignment
    ''' must allow for it.
    ''' </summary>
    Private _Impuesto As String = String.Empty

    Public Property Impuesto() As String
        Get
            Return Me._Impuesto
        End Get
        Set(ByVal value As String)
            Me._Impuesto = value
        End Set
    End Property

    Private _Importe As String = String.Empty

    Public Property Importe() As String
        Get
            Return Me._Importe
        End Get
        Set(ByVal value As String)
            Me._Importe = value
        End Set
    End Property


    ''' <summary>
    ''' Integer that defaults to 0, so a row whose OperacionId was never set can't be told apart
    ''' from one set to 0.
    ''' </summary>
    Private _OperacionId As Integer = 0
    Public Property OperacionId As Integer
        Get
            Return _OperacionId
        End Get
        Set(value As Integer)
            _OperacionId = value
        End Set
    End Property

    ''' <summary>
    ''' Column names as overridable instance properties. A subclass can return different names
    ''' without touching the entity, but each value must be read from an instance.
    ''' </summary>
    Public Class FieldNames
        Public Overridable ReadOnly Property ID As String
            Get
                Return "NUM_DOC"
            End Get
        End Property

        Public Overridable ReadOnly Property Impuesto As String
            Get
                Return "Impuesto"
            End Get
        End Property

        Public Overridable ReadOnly Property Importe As String
            Get
                Return "Importe"
            End Get
        End Property

        Public Overridable ReadOnly Property OperacionId As String
            Get
                Return "OperacionId"
            End Get
        End Property

    End Class

    ''' <summary>
    ''' The same names as compile-time constants, for use where a constant is required, such as
    ''' Select Case labels or attribute arguments. Each constant must stay equal to its FieldNames
    ''' counterpart, or code using one set will read a different column than code using the other.
    ''' </summary>
    Public Class Fields
        Public Const ID As String = "NUM_DOC"
        Public Const Impuesto As String = "Impuesto"
        Public Const Importe As String = "Importe"
        Public Const OperacionId As String = "OperacionId"

    End Class


    ' The payment complement's tax fields (Pagos 2.0), which its data class writes and reads.
    Public Property Retencion As String
    ''' <summary>
    ''' These auto-properties have no initializer, so TasaOCuota and TipoFactor start as Nothing,
    ''' unlike the String.Empty defaults of the backing-field properties above. Neither FieldNames
    ''' nor Fields names a column for them.
    ''' </summary>
    Public Property TasaOCuota As String
    Public Property TipoFactor As String
    ''' <summary>
    ''' Decimal, defaulting to 0, while Importe in this class is a String. Comparing or summing the
    ''' two takes a conversion.
    ''' </summary>
    Public Property Base As Decimal
End Class

''' <summary>
''' Transferred tax row, laid out like CLS_Retencion plus TipoFactor and TasaOCuota. All four text
''' properties start as String.Empty.
''' </summary>
Public Class CLS_Traslado
    Private _ID As Integer = 0

    Public Property Id() As Integer
        Get
            Return Me._ID
        End Get
        Set(ByVal value As Integer)
            Me._ID = value
        End Set
    End Property

    Private _Impuesto As String = String.Empty

    Public Property Impuesto() As String
        Get
            Return Me._Impuesto
        End Get
        Set(ByVal value As String)
            Me._Impuesto = value
        End Set
    End Property

    Private _TipoFactor As String = String.Empty

    Public Property TipoFactor() As String
        Get
            Return Me._TipoFactor
        End Get
        Set(ByVal value As String)
            Me._TipoFactor = value
        End Set
    End Property

    ''' <summary>
    ''' Kept as text here, but CLS_gComprobanteDetalleInfo.Tras_TasaoCuota is Decimal. Copying
    ''' between them needs a culture-aware parse, since "0.160000" parsed under a culture that uses
    ''' a comma as decimal separator does not give 0.16.
    ''' </summary>
    Private _TasaOCuota As String = String.Empty

    Public Property TasaOCuota() As String
        Get
            Return Me._TasaOCuota
        End Get
        Set(ByVal value As String)
            Me._TasaOCuota = value
        End Set
    End Property

    Private _Importe As String = String.Empty

    Public Property Importe() As String
        Get
            Return Me._Importe
        End Get
        Set(ByVal value As String)
            Me._Importe = value
        End Set
    End Property

    Private _OperacionId As Integer = 0

    Public Property OperacionId() As Integer
        Get
            Return _OperacionId
        End Get
        Set(value As Integer)
            _OperacionId = value
        End Set
    End Property

    ''' <summary>
    ''' Same overridable-name scheme as CLS_Retencion.FieldNames. The six entries match the six
    ''' backing-field properties one to one.
    ''' </summary>
    Public Class FieldNames
        Public Overridable ReadOnly Property ID As String
            Get
                Return "NUM_DOC"
            End Get
        End Property

        Public Overridable ReadOnly Property Impuesto As String
            Get
                Return "Impuesto"
            End Get
        End Property

        Public Overridable ReadOnly Property TipoFactor As String
            Get
                Return "TipoFactor"
            End Get
        End Property

        Public Overridable ReadOnly Property TasaOCuota As String
            Get
                Return "TasaOCuota"
            End Get
        End Property

        Public Overridable ReadOnly Property Importe As String
            Get
                Return "Importe"
            End Get
        End Property

        Public Overridable ReadOnly Property OperacionId As String
            Get
                Return "OperacionId"
            End Get
        End Property


    End Class

    ''' <summary>
    ''' Must be kept in step with FieldNames above: each constant repeats the string its FieldNames
    ''' property returns.
    ''' </summary>
    Public Class Fields
        Public Const ID As String = "NUM_DOC"
        Public Const Impuesto As String = "Impuesto"
        Public Const TipoFactor As String = "TipoFactor"
        Public Const TasaOCuota As String = "TasaOCuota"
        Public Const Importe As String = "Importe"
        Public Const OperacionId As String = "OperacionId"

    End Class

    ' The payment complement's tax fields (Pagos 2.0), which its data class writes and reads.
    Public Property Traslado As String
    ''' <summary>
    ''' Base starts at 0D. Traslado, with no initializer, starts as Nothing, and neither has a
    ''' column name in FieldNames or Fields.
    ''' </summary>
    Public Property Base As Decimal
End Class


''' <summary>
''' Links an operation to a related CFDI by UUID. UUID starts as String.Empty, and Id and
''' OperacionId start at 0.
''' </summary>
Public Class CLS_gCFDIRelacionadoInfo
    Private _ID As Integer = 0

    Public Property Id() As Integer
        Get
            Return Me._ID
        End Get
        Set(ByVal value As Integer)
            Me._ID = value
        End Set
    End Property

    Private _OperacionId As Integer = 0

    Public Property OperacionId() As Integer
        Get
            Return Me._OperacionId
        End Get
        Set(ByVal value As Integer)
            Me._OperacionId = value
        End Set
    End Property

    Private _UUID As String = String.Empty

    Public Property UUID() As String
        Get
            Return Me._UUID
        End Get
        Set(ByVal value As String)
            Me._UUID = value
        End Set
    End Property

    ''' <summary>
    ''' The property here is spelled Id while Fields uses ID. VB is case-insensitive, so both
    ''' resolve the same way, and the column names are identical.
    ''' </summary>
    Public Class FieldNames
        Public Overridable ReadOnly Property Id As String
            Get
                Return "NUM_DOC"
            End Get
        End Property

        Public Overridable ReadOnly Property OperacionId As String
            Get
                Return "OperacionId"
            End Get
        End Property

        Public Overridable ReadOnly Property UUID As String
            Get
                Return "UUID"
            End Get
        End Property

    End Class

    Public Class Fields
        Public Const ID As String = "NUM_DOC"
        Public Const OperacionId As String = "OperacionId"
        Public Const UUID As String = "UUID"
    End Class
End Class

''' <summary>
''' One invoice line (concepto). None of its backing fields has an initializer, so every string
''' property starts as Nothing and every numeric one at 0.
''' </summary>
Public Class CLS_gComprobanteDetalleInfo
    Private _Id As Integer
    Public Property Id As Integer
        Get
            Return _Id
        End Get
        Set(value As Integer)
            _Id = value
        End Set
    End Property

    Private _ComprobanteId As Integer
    ''' <summary>
    ''' Mapped to column NUM_DOC, the name the other three classes use for their Id. That is the
    ''' column through which a line joins its parent document.
    ''' </summary>
    Public Property ComprobanteId As Integer
        Get
            Return _ComprobanteId
        End Get
        Set(value As Integer)
            _ComprobanteId = value
        End Set
    End Property

    Private _Importe As Double
    ''' <summary>
    ''' Importe, Cantidad and valorUnitario are Double, while the discount and tax amounts are
    ''' Decimal. For example, 3 * 0.1 in Double gives 0.30000000000000004, not exactly 0.3. Mixing
    ''' the two in arithmetic under Option Strict On needs CDec or CDbl, and the Double results may
    ''' need rounding before comparison.
    ''' </summary>
    Public Property Importe As Double
        Get
            Return _Importe
        End Get
        Set(value As Double)
            _Importe = value
        End Set
    End Property

    Private _Cantidad As Double
    Public Property Cantidad As Double
        Get
            Return _Cantidad
        End Get
        Set(value As Double)
            _Cantidad = value
        End Set
    End Property

    Private _Descripcion As String
    Public Property Descripcion As String
        Get
            Return _Descripcion
        End Get
        Set(value As String)
            _Descripcion = value
        End Set
    End Property

    Private _NoIdentificacion As String
    Public Property NoIdentificacion As String
        Get
            Return _NoIdentificacion
        End Get
        Set(value As String)
            _NoIdentificacion = value
        End Set
    End Property

    Private _unidad As String
    Public Property Unidad As String
        Get
            Return _unidad
        End Get
        Set(value As String)
            _unidad = value
        End Set
    End Property

    Private _valorUnitario As Double
    ''' <summary>
    ''' The property name begins in lower case. Callers reference it as valorUnitario, while
    ''' FieldNames spells it ValorUnitario; VB is case-insensitive, so both resolve.
    ''' </summary>
    Public Property valorUnitario As Double
        Get
            Return _valorUnitario
        End Get
        Set(value As Double)
            _valorUnitario = value
        End Set
    End Property

    Private _Clave As String
    ''' <summary>
    ''' Its column is ClaveProducto, not Clave, so a lookup by the property name would miss the
    ''' column.
    ''' </summary>
    Public Property Clave As String
        Get
            Return _Clave
        End Get
        Set(value As String)
            _Clave = value
        End Set
    End Property

    Private _ClaveProdServ As String
    Public Property ClaveProdServ As String
        Get
            Return _ClaveProdServ
        End Get
        Set(value As String)
            _ClaveProdServ = value
        End Set
    End Property

    Private _ClaveUnidad As String
    Public Property ClaveUnidad As String
        Get
            Return _ClaveUnidad
        End Get
        Set(value As String)
            _ClaveUnidad = value
        End Set
    End Property

    Private _DescuentoC As Decimal
    ''' <summary>
    ''' Stored in the DescuentoConcepto column, so the property name and the column name differ here
    ''' too.
    ''' </summary>
    Public Property DescuentoC As Decimal
        Get
            Return _DescuentoC
        End Get
        Set(value As Decimal)
            _DescuentoC = value
        End Set
    End Property

    Private _Tras_Base As Decimal
    ''' <summary>
    ''' The Tras_ properties hold one transferred tax of the line in flat columns: base, tax key,
    ''' factor type, rate and amount. Only one such tax fits in these columns; the Impuesto list
    ''' further down can carry several.
    ''' </summary>
    Public Property Tras_Base As Decimal
        Get
            Return _Tras_Base
        End Get
        Set(value As Decimal)
            _Tras_Base = value
        End Set
    End Property

    Private _Tras_Impuesto As String
    Public Property Tras_Impuesto As String
        Get
            Return _Tras_Impuesto
        End Get
        Set(value As String)
            _Tras_Impuesto = value
        End Set
    End Property

    Private _Tras_TipoFactor As String
    Public Property Tras_TipoFactor As String
        Get
            Return _Tras_TipoFactor
        End Get
        Set(value As String)
            _Tras_TipoFactor = value
        End Set
    End Property

    Private _Tras_TasaoCuota As Decimal
    Public Property Tras_TasaoCuota As Decimal
        Get
            Return _Tras_TasaoCuota
        End Get
        Set(value As Decimal)
            _Tras_TasaoCuota = value
        End Set
    End Property

    Private _Tras_Importe As Decimal
    Public Property Tras_Importe As Decimal
        Get
            Return _Tras_Importe
        End Get
        Set(value As Decimal)
            _Tras_Importe = value
        End Set
    End Property

    Private _Tras_Iva As Decimal
    ''' <summary>
    ''' IVA and IEPS transferred amounts each have their own column (IvaTraslado and IEPSTraslado),
    ''' besides the single Tras_Importe.
    ''' </summary>
    Public Property Tras_Iva As Decimal
        Get
            Return _Tras_Iva
        End Get
        Set(value As Decimal)
            _Tras_Iva = value
        End Set
    End Property

    Private _Tras_IEPS As Decimal
    Public Property Tras_IEPS As Decimal
        Get
            Return _Tras_IEPS
        End Get
        Set(value As Decimal)
            _Tras_IEPS = value
        End Set
    End Property

    Private _Ret_Base As Decimal
    ''' <summary>
    ''' The Ret_ properties mirror the Tras_ group for one withheld tax, with columns prefixed
    ''' Retencion instead of Traslado.
    ''' </summary>
    Public Property Ret_Base As Decimal
        Get
            Return _Ret_Base
        End Get
        Set(value As Decimal)
            _Ret_Base = value
        End Set
    End Property

    Private _Ret_Impuesto As String
    Public Property Ret_Impuesto As String
        Get
            Return _Ret_Impuesto
        End Get
        Set(value As String)
            _Ret_Impuesto = value
        End Set
    End Property

    Private _Ret_TipoFactor As String
    Public Property Ret_TipoFactor As String
        Get
            Return _Ret_TipoFactor
        End Get
        Set(value As String)
            _Ret_TipoFactor = value
        End Set
    End Property

    Private _Ret_TasaoCuota As Decimal
    Public Property Ret_TasaoCuota As Decimal
        Get
            Return _Ret_TasaoCuota
        End Get
        Set(value As Decimal)
            _Ret_TasaoCuota = value
        End Set
    End Property

    Private _Ret_Importe As Decimal
    Public Property Ret_Importe As Decimal
        Get
            Return _Ret_Importe
        End Get
        Set(value As Decimal)
            _Ret_Importe = value
        End Set
    End Property

    ''' <summary>Every tax (transferred or withheld) of the line, as the XML import reads them; Nothing until set.</summary>
    Private _Impuesto As List(Of Global.LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.CLS_ImpuestoProducto_Info)
    ''' <summary>
    ''' The getter hands back the stored list itself, not a copy. Items added or removed through it
    ''' change this entity's list, and callers must check for Nothing before enumerating it.
    ''' </summary>
    Public Property Impuesto As List(Of Global.LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.CLS_ImpuestoProducto_Info)
        Get
            Return _Impuesto
        End Get
        Set(value As List(Of Global.LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.CLS_ImpuestoProducto_Info))
            _Impuesto = value
        End Set
    End Property

    ''' <summary>
    ''' Column names for the line, including names that differ from the property names: Id is IdDet,
    ''' ComprobanteId is NUM_DOC, Clave is ClaveProducto and DescuentoC is DescuentoConcepto.
    ''' </summary>
    Public Class FieldNames

        Public Overridable ReadOnly Property Id As String
            Get
                Return "IdDet"
            End Get
        End Property

        Public Overridable ReadOnly Property ComprobanteId As String
            Get
                Return "NUM_DOC"
            End Get
        End Property

        Public Overridable ReadOnly Property Importe As String
            Get
                Return "Importe"
            End Get
        End Property

        Public Overridable ReadOnly Property Cantidad As String
            Get
                Return "Cantidad"
            End Get
        End Property

        Public Overridable ReadOnly Property Descripcion As String
            Get
                Return "Descripcion"
            End Get
        End Property

        Public Overridable ReadOnly Property NoIdentificacion As String
            Get
                Return "noIdentificacion"
            End Get
        End Property

        Public Overridable ReadOnly Property Unidad As String
            Get
                Return "unidad"
            End Get
        End Property

        Public Overridable ReadOnly Property ValorUnitario As String
            Get
                Return "valorUnitario"
            End Get
        End Property

        Public Overridable ReadOnly Property Clave As String
            Get
                Return "ClaveProducto"
            End Get
        End Property

        Public Overridable ReadOnly Property ClaveProdServ As String
            Get
                Return "ClaveProdServ"
            End Get
        End Property

        Public Overridable ReadOnly Property ClaveUnidad As String
            Get
                Return "ClaveUnidad"
            End Get
        End Property
        ''' <summary>CFDI 4.0's tax-object key of the line.</summary>
        Public Overridable ReadOnly Property ObjetoImp As String
            Get
                ' Only FieldNames has an ObjetoImp entry. DataBaseFieldName has no ObjetoImp
                ' constant, and the entity has no ObjetoImp property to hold a value read under
                ' this name.
                Return "ObjetoImp"
            End Get
        End Property

        Public Overridable ReadOnly Property DescuentoC As String
            Get
                Return "DescuentoConcepto"
            End Get
        End Property

        Public Overridable ReadOnly Property Tras_Base As String
            Get
                Return "TrasladoBase"
            End Get
        End Property

        Public Overridable ReadOnly Property Tras_Impuesto As String
            Get
                Return "TrasladoImpuesto"
            End Get
        End Property

        Public Overridable ReadOnly Property Tras_TipoFactor As String
            Get
                Return "TrasladoTipoFactor"
            End Get
        End Property

        Public Overridable ReadOnly Property Tras_TasaoCuota As String
            Get
                Return "TrasladoTasaoCuota"
            End Get
        End Property

        Public Overridable ReadOnly Property Tras_Importe As String
            Get
                Return "TrasladoImporte"
            End Get
        End Property

        Public Overridable ReadOnly Property Tras_Iva As String
            Get
                Return "IvaTraslado"
            End Get
        End Property

        Public Overridable ReadOnly Property Tras_IEPS As String
            Get
                Return "IEPSTraslado"
            End Get
        End Property

        Public Overridable ReadOnly Property Ret_Base As String
            Get
                Return "RetencionBase"
            End Get
        End Property

        Public Overridable ReadOnly Property Ret_Impuesto As String
            Get
                Return "RetencionImpuesto"
            End Get
        End Property

        Public Overridable ReadOnly Property Ret_TipoFactor As String
            Get
                Return "RetencionTipoFactor"
            End Get
        End Property

        Public Overridable ReadOnly Property Ret_TasaoCuota As String
            Get
                Return "RetencionTasaoCuota"
            End Get
        End Property

        Public Overridable ReadOnly Property Ret_Importe As String
            Get
                Return "RetencionImporte"
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Constant counterpart of FieldNames, under a different class name than the Fields used by the
    ''' other three entities. Every entry matches its FieldNames string except ObjetoImp, which
    ''' exists only in FieldNames.
    ''' </summary>
    Public Class DataBaseFieldName
        Public Const Id As String = "IdDet"
        Public Const ComprobanteId As String = "NUM_DOC"
        Public Const Importe As String = "Importe"
        Public Const Cantidad As String = "Cantidad"
        Public Const Descripcion As String = "Descripcion"
        Public Const NoIdentificacion As String = "noIdentificacion"
        Public Const Unidad As String = "unidad"
        Public Const ValorUnitario As String = "valorUnitario"
        Public Const Clave As String = "ClaveProducto"
        Public Const ClaveProdServ As String = "ClaveProdServ"
        Public Const ClaveUnidad As String = "ClaveUnidad"
        Public Const DescuentoC As String = "DescuentoConcepto"
        Public Const Tras_Base As String = "TrasladoBase"
        Public Const Tras_Impuesto As String = "TrasladoImpuesto"
        Public Const Tras_TipoFactor As String = "TrasladoTipoFactor"
        Public Const Tras_TasaoCuota As String = "TrasladoTasaoCuota"
        Public Const Tras_Importe As String = "TrasladoImporte"
        Public Const Tras_Iva As String = "IvaTraslado"
        Public Const Tras_IEPS As String = "IEPSTraslado"
        Public Const Ret_Base As String = "RetencionBase"
        Public Const Ret_Impuesto As String = "RetencionImpuesto"
        Public Const Ret_TipoFactor As String = "RetencionTipoFactor"
        Public Const Ret_TasaoCuota As String = "RetencionTasaoCuota"
        ''' <summary>
        ''' The last withheld-tax column. Renaming any of these strings means changing the
        ''' FieldNames property with the same name as well.
        ''' </summary>
        Public Const Ret_Importe As String = "RetencionImporte"
    End Class
End Class

End Namespace
