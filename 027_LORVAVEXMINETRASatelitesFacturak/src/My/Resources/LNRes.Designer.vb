Namespace My.Resources
    ''' <summary>
    ''' The LNRes resources the code reads; texts the first commit lacks are their own key names.
    ''' </summary>
    Friend NotInheritable Class LNRes
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then resourceMan = New Global.System.Resources.ResourceManager("LORVAVEX.MINETRA.Satelites.Facturak.LNRes", GetType(LNRes).Assembly)
                Return resourceMan
            End Get
        End Property

        Friend Shared ReadOnly Property _1207_() As String
            Get
                Return ResourceManager.GetString("_1207_", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property _2940_NA() As String
            Get
                Return ResourceManager.GetString("_2940_NA", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property _2979_ElDocumentoXNoTieneConceptosDeFac() As String
            Get
                Return ResourceManager.GetString("_2979_ElDocumentoXNoTieneConceptosDeFac", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property _4749_1() As String
            Get
                Return ResourceManager.GetString("_4749_1", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property _4812_NoSeObtuvieronLasCatalogacionesD() As String
            Get
                Return ResourceManager.GetString("_4812_NoSeObtuvieronLasCatalogacionesD", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property _5468_No_Hay_conceptos_financieros_confi() As String
            Get
                Return ResourceManager.GetString("_5468_No_Hay_conceptos_financieros_confi", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property _7670_N_400303002005() As String
            Get
                Return ResourceManager.GetString("_7670_N_400303002005", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property _7679_N_400303002002() As String
            Get
                Return ResourceManager.GetString("_7679_N_400303002002", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property _7680_N_400303002000() As String
            Get
                Return ResourceManager.GetString("_7680_N_400303002000", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property _7682_N_400303002004() As String
            Get
                Return ResourceManager.GetString("_7682_N_400303002004", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property _7695_N_A() As String
            Get
                Return ResourceManager.GetString("_7695_N_A", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property _7790_Anticipo_FPUE_FOLIO() As String
            Get
                Return ResourceManager.GetString("_7790_Anticipo_FPUE_FOLIO", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property _7805_AC() As String
            Get
                Return ResourceManager.GetString("_7805_AC", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property _7824_Cta_Docto_X() As String
            Get
                Return ResourceManager.GetString("_7824_Cta_Docto_X", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property _7836_inversinporcto() As String
            Get
                Return ResourceManager.GetString("_7836_inversinporcto", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property _7844_CtaPagarPM() As String
            Get
                Return ResourceManager.GetString("_7844_CtaPagarPM", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property _7845_CA() As String
            Get
                Return ResourceManager.GetString("_7845_CA", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property _7877_FCP() As String
            Get
                Return ResourceManager.GetString("_7877_FCP", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property _7885_Cta_Docto_X() As String
            Get
                Return ResourceManager.GetString("_7885_Cta_Docto_X", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property _7888_OV() As String
            Get
                Return ResourceManager.GetString("_7888_OV", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property _7889_GTO() As String
            Get
                Return ResourceManager.GetString("_7889_GTO", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property _7890_INT() As String
            Get
                Return ResourceManager.GetString("_7890_INT", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property _7891_VAR() As String
            Get
                Return ResourceManager.GetString("_7891_VAR", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property _7892_CC() As String
            Get
                Return ResourceManager.GetString("_7892_CC", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property _7893_IM() As String
            Get
                Return ResourceManager.GetString("_7893_IM", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property _7920_FCCP() As String
            Get
                Return ResourceManager.GetString("_7920_FCCP", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property _7924_Pago_Facturas() As String
            Get
                Return ResourceManager.GetString("_7924_Pago_Facturas", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property CtaIngresosVacio_CC() As String
            Get
                Return ResourceManager.GetString("CtaIngresosVacio_CC", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property DeptoVacio_CC_IM() As String
            Get
                Return ResourceManager.GetString("DeptoVacio_CC_IM", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property DeptoVacio_GTO_INT() As String
            Get
                Return ResourceManager.GetString("DeptoVacio_GTO_INT", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property DeptoVacio_OV() As String
            Get
                Return ResourceManager.GetString("DeptoVacio_OV", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property DeptoVacio_VAR() As String
            Get
                Return ResourceManager.GetString("DeptoVacio_VAR", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property FiltroDeptoContable() As String
            Get
                Return ResourceManager.GetString("FiltroDeptoContable", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ServicioVacio_CC() As String
            Get
                Return ResourceManager.GetString("ServicioVacio_CC", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ServicioVacio_GTO_IM() As String
            Get
                Return ResourceManager.GetString("ServicioVacio_GTO_IM", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ServicioVacio_INT() As String
            Get
                Return ResourceManager.GetString("ServicioVacio_INT", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ServicioVacio_OV() As String
            Get
                Return ResourceManager.GetString("ServicioVacio_OV", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ServicioVacio_VAR() As String
            Get
                Return ResourceManager.GetString("ServicioVacio_VAR", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
