' Holds one set of general settings: folders for incoming, processed and failed import files, two
' account codes, and tax display switches. It also covers the import source, automatic-import
' switches for several kinds of records, and a few export and validation options. Most settings
' live in private m_ fields behind pass-through properties. The three tax display switches and the
' two Zalbeno settings are public auto-properties whose m_ names stay visible, each wrapped by a
' second, plain-named property. DataBaseFieldName gives the column name for each stored setting,
' and OriginImportSource names the integer values 0 and 1.
Namespace Entity
    Public Class CLS_GeneralConfigInfo
        ''' <summary>
        ''' None of the private fields has an initializer, so the strings start as Nothing, Id at 0
        ''' and every Boolean at False until a loader or caller sets them.
        ''' </summary>
        Private m_Id As Integer
        Private m_TipoFecha As String
        Private m_ImportXmlPath As String
        Private m_ImportProcesedPath As String
        Private m_ImportErrorPath As String
        Private m_CtaIvaXPagar As String
        Private m_CtaIvaXCobrar As String
        ''' <summary>
        ''' Unlike the other m_ members, these three are public auto-properties, so outside code can
        ''' reach them directly as well as through MostrarImpuestosSum, MostrarImpuestosDet and
        ''' MostrarImpuestos. The wrappers refer to them by name, so renaming one breaks its
        ''' wrapper.
        ''' </summary>
        Public Property m_MostrarImpuestosSum As Boolean
        Public Property m_MostrarImpuestosDet As Boolean
        Public Property m_MostrarImpuestos As Boolean

#Region "-----Auto import-----"
        ''' <summary>
        ''' ImportSource is typed Integer rather than OriginImportSource, so it can hold any number.
        ''' 0 corresponds to XML and 1 to TXT_Estándar in that enum.
        ''' </summary>
        Private m_ImportSource As Integer
        ''' <summary>
        ''' The six auto-import switches start False, so a freshly built object has all of them
        ''' turned off.
        ''' </summary>
        Private m_AutoImportClient As Boolean
        Private m_AutoImportSupplier As Boolean
        Private m_AutoImportTrabajador As Boolean
        Private m_AutoImportProducts As Boolean
        Private m_AutoImportSupplierProducts As Boolean
        Private m_AutoImportTrabajadorProducts As Boolean
#End Region

#Region "----- 13Junio17 -----"
        ''' <summary>
        ''' Public auto-properties that ImportarZalbeno and IDProyZalbeno read and write. Each pair
        ''' of names shares one value.
        ''' </summary>
        Public Property m_ImportarZalbeno As Boolean
        Public Property m_IDProyZalbeno As String

        Private m_ExportNameFormat As String
        Private m_ValidarEstatusSAT As Boolean

        Public Property Id() As Integer
            Get
                Return Me.m_Id
            End Get
            Set(ByVal Value As Integer)
                Me.m_Id = Value
            End Set
        End Property

        ''' <summary>
        ''' TipoFecha is free text here; this class enforces no set of allowed values.
        ''' </summary>
        Public Property TipoFecha() As String
            Get
                Return Me.m_TipoFecha
            End Get
            Set(ByVal Value As String)
                Me.m_TipoFecha = Value
            End Set
        End Property

        Public Property ImportXmlPath() As String
            Get
                Return Me.m_ImportXmlPath
            End Get
            Set(ByVal Value As String)
                Me.m_ImportXmlPath = Value
            End Set
        End Property

        ''' <summary>
        ''' The property is ImportProcesedPath, but its column constant is "ProcesedPath", so search
        ''' for the shorter name when tracing where this value is stored.
        ''' </summary>
        Public Property ImportProcesedPath() As String
            Get
                Return Me.m_ImportProcesedPath
            End Get
            Set(ByVal Value As String)
                Me.m_ImportProcesedPath = Value
            End Set
        End Property

        Public Property ImportErrorPath() As String
            Get
                Return Me.m_ImportErrorPath
            End Get
            Set(ByVal Value As String)
                Me.m_ImportErrorPath = Value
            End Set
        End Property

        ''' <summary>
        ''' Account codes are held as strings, so their format, including separators or leading
        ''' zeros, is kept exactly as loaded.
        ''' </summary>
        Public Property CtaIvaXPagar() As String
            Get
                Return Me.m_CtaIvaXPagar
            End Get
            Set(ByVal Value As String)
                Me.m_CtaIvaXPagar = Value
            End Set
        End Property

        Public Property CtaIvaXCobrar() As String
            Get
                Return Me.m_CtaIvaXCobrar
            End Get
            Set(ByVal Value As String)
                Me.m_CtaIvaXCobrar = Value
            End Set
        End Property

        ''' <summary>
        ''' This wrapper and the next two add nothing to their auto-properties: a value set through
        ''' either name is read back unchanged through the other.
        ''' </summary>
        Public Property MostrarImpuestosSum() As Boolean
            Get
                Return Me.m_MostrarImpuestosSum
            End Get
            Set(ByVal Value As Boolean)
                Me.m_MostrarImpuestosSum = Value
            End Set
        End Property

        Public Property MostrarImpuestosDet() As Boolean
            Get
                Return Me.m_MostrarImpuestosDet
            End Get
            Set(ByVal Value As Boolean)
                Me.m_MostrarImpuestosDet = Value
            End Set
        End Property

        Public Property MostrarImpuestos() As Boolean
            Get
                Return Me.m_MostrarImpuestos
            End Get
            Set(ByVal Value As Boolean)
                Me.m_MostrarImpuestos = Value
            End Set
        End Property

        ''' <summary>
        ''' The members are fixed numbers, XML = 0 and TXT_Estándar = 1. A stored 1 read through
        ''' CType(ImportSource, OriginImportSource) yields TXT_Estándar. A stored 2 converts without
        ''' error but matches no named member.
        ''' </summary>
        Public Enum OriginImportSource
            XML = 0
            TXT_Estándar = 1
        End Enum

        Public Property ImportSource() As Integer
            Get
                Return Me.m_ImportSource
            End Get
            Set(ByVal Value As Integer)
                Me.m_ImportSource = Value
            End Set
        End Property

        Public Property AutoImportClient() As Boolean
            Get
                Return Me.m_AutoImportClient
            End Get
            Set(ByVal Value As Boolean)
                Me.m_AutoImportClient = Value
            End Set
        End Property

        Public Property AutoImportSupplier() As Boolean
            Get
                Return Me.m_AutoImportSupplier
            End Get
            Set(ByVal Value As Boolean)
                Me.m_AutoImportSupplier = Value
            End Set
        End Property

        Public Property AutoImportTrabajador() As Boolean
            Get
                Return Me.m_AutoImportTrabajador
            End Get
            Set(ByVal Value As Boolean)
                Me.m_AutoImportTrabajador = Value
            End Set
        End Property

        Public Property AutoImportProducts() As Boolean
            Get
                Return Me.m_AutoImportProducts
            End Get
            Set(ByVal Value As Boolean)
                Me.m_AutoImportProducts = Value
            End Set
        End Property

        Public Property AutoImportSupplierProducts() As Boolean
            Get
                Return Me.m_AutoImportSupplierProducts
            End Get
            Set(ByVal Value As Boolean)
                Me.m_AutoImportSupplierProducts = Value
            End Set
        End Property

        Public Property AutoImportTrabajadorProducts() As Boolean
            Get
                Return Me.m_AutoImportTrabajadorProducts
            End Get
            Set(ByVal Value As Boolean)
                Me.m_AutoImportTrabajadorProducts = Value
            End Set
        End Property
#End Region

        Public Property ImportarZalbeno As Boolean
            Get
                Return m_ImportarZalbeno
            End Get
            Set(value As Boolean)
                m_ImportarZalbeno = value
            End Set
        End Property

        Public Property IDProyZalbeno As String
            Get
                Return m_IDProyZalbeno
            End Get
            Set(value As String)
                m_IDProyZalbeno = value
            End Set
        End Property

        ''' <summary>
        ''' ExportNameFormat is only stored and returned here; this class does not apply it to any
        ''' name.
        ''' </summary>
        Public Property ExportNameFormat As String
            Get
                Return m_ExportNameFormat
            End Get
            Set(value As String)
                m_ExportNameFormat = value
            End Set
        End Property

        ''' <summary>
        ''' ValidarEstatusSAT is a plain switch that starts False, like the other Booleans.
        ''' </summary>
        Public Property ValidarEstatusSAT() As Boolean
            Get
                Return Me.m_ValidarEstatusSAT
            End Get
            Set(ByVal Value As Boolean)
                Me.m_ValidarEstatusSAT = Value
            End Set
        End Property

        ''' <summary>Whether the fuel account statements are imported (Guardata's default: no).</summary>
        Public Property EstadoDeCuentaCombustible As Boolean


        ''' <summary>
        ''' Gives the column name for each stored setting. Most equal the property name, with these
        ''' exceptions: Id is "Num_Doc", ImportProcesedPath is "ProcesedPath", and the auto-import
        ''' switches use shorter lower-case names. For example, AutoImportClient maps to
        ''' "importClient" and AutoImportProducts maps to the singular "importProduct".
        ''' </summary>
        Public Class DataBaseFieldName
            Public Const Id As String = "Num_Doc"
            Public Const ImportXmlPath As String = "ImportXmlPath"
            Public Const ImportProcesedPath As String = "ProcesedPath"
            Public Const ImportErrorPath As String = "ImportErrorPath"
            Public Const CtaIvaXPagar As String = "CtaIvaXPagar"
            Public Const CtaIvaXCobrar As String = "CtaIvaXCobrar"
            Public Const TipoFecha As String = "TipoFecha"
            Public Const MostrarImpuestosSum As String = "MostrarImpuestosSum"
            Public Const MostrarImpuestosDet As String = "MostrarImpuestosDet"
            Public Const MostrarImpuestos As String = "MostrarImpuestos"

#Region "-----Auto import-----"
            Public Const ImportSource As String = "ImportSource"
            Public Const AutoImportClient As String = "importClient"
            Public Const AutoImportSupplier As String = "importSupplier"
            Public Const AutoImportTrabajador As String = "importTrabajador"
            Public Const AutoImportProducts As String = "importProduct"
            Public Const AutoImportSupplierProducts As String = "importSupplierProduct"
            Public Const AutoImportTrabajadorProducts As String = "importTrabajadorProduct"
#End Region

#Region "----- 13Junio17 -----"
            ''' <summary>
            ''' The Zalbeno, ExportNameFormat and ValidarEstatusSAT constants equal their property
            ''' names, so ImportarZalbeno maps to "ImportarZalbeno" and ValidarEstatusSAT to
            ''' "ValidarEstatusSAT".
            ''' </summary>
            Public Const ImportarZalbeno As String = "ImportarZalbeno"
            Public Const IDProyZalbeno = "IDProyZalbeno"

            Public Const ExportNameFormat = "ExportNameFormat"
            Public Const ValidarEstatusSAT = "ValidarEstatusSAT"

#End Region


        End Class

    End Class
End Namespace
