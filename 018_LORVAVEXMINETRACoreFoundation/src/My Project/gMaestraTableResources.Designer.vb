Namespace My.Resources
    ''' <summary>
    ''' Column names of Guardata's gMaestra table (the receipts imported from XML).
    ''' </summary>
    Public NotInheritable Class gMaestraTableResources
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then resourceMan = New Global.System.Resources.ResourceManager("LORVAVEX.MINETRA.CoreFoundation.gMaestraTableResources", GetType(gMaestraTableResources).Assembly)
                Return resourceMan
            End Get
        End Property

        Public Shared ReadOnly Property Año() As String
            Get
                Return ResourceManager.GetString("Año", resourceCulture)
            End Get
        End Property
        Public Shared ReadOnly Property AcuseCancelado() As String
            Get
                Return ResourceManager.GetString("AcuseCancelado", resourceCulture)
            End Get
        End Property
        Public Shared ReadOnly Property AgrupacionId() As String
            Get
                Return ResourceManager.GetString("AgrupacionId", resourceCulture)
            End Get
        End Property
        Public Shared ReadOnly Property Cancelado() As String
            Get
                Return ResourceManager.GetString("Cancelado", resourceCulture)
            End Get
        End Property
        Public Shared ReadOnly Property CanceladoContabilizado() As String
            Get
                Return ResourceManager.GetString("CanceladoContabilizado", resourceCulture)
            End Get
        End Property
        Public Shared ReadOnly Property ClaveNomina() As String
            Get
                Return ResourceManager.GetString("ClaveNomina", resourceCulture)
            End Get
        End Property
        Public Shared ReadOnly Property Descuento() As String
            Get
                Return ResourceManager.GetString("Descuento", resourceCulture)
            End Get
        End Property
        Public Shared ReadOnly Property FechaFacturacion() As String
            Get
                Return ResourceManager.GetString("FechaFacturacion", resourceCulture)
            End Get
        End Property
        Public Shared ReadOnly Property FechaGeneracionPoliza() As String
            Get
                Return ResourceManager.GetString("FechaGeneracionPoliza", resourceCulture)
            End Get
        End Property
        Public Shared ReadOnly Property FechaPago() As String
            Get
                Return ResourceManager.GetString("FechaPago", resourceCulture)
            End Get
        End Property
        Public Shared ReadOnly Property FechaTimbrado() As String
            Get
                Return ResourceManager.GetString("FechaTimbrado", resourceCulture)
            End Get
        End Property
        Public Shared ReadOnly Property Folio() As String
            Get
                Return ResourceManager.GetString("Folio", resourceCulture)
            End Get
        End Property
        Public Shared ReadOnly Property FormaDePago() As String
            Get
                Return ResourceManager.GetString("FormaDePago", resourceCulture)
            End Get
        End Property
        Public Shared ReadOnly Property ID() As String
            Get
                Return ResourceManager.GetString("ID", resourceCulture)
            End Get
        End Property
        Public Shared ReadOnly Property IdPDF() As String
            Get
                Return ResourceManager.GetString("IdPDF", resourceCulture)
            End Get
        End Property
        Public Shared ReadOnly Property Informacion() As String
            Get
                Return ResourceManager.GetString("Informacion", resourceCulture)
            End Get
        End Property
        Public Shared ReadOnly Property ISHImporte() As String
            Get
                Return ResourceManager.GetString("ISHImporte", resourceCulture)
            End Get
        End Property
        Public Shared ReadOnly Property ISHPorcentaje() As String
            Get
                Return ResourceManager.GetString("ISHPorcentaje", resourceCulture)
            End Get
        End Property
        Public Shared ReadOnly Property IsValid() As String
            Get
                Return ResourceManager.GetString("IsValid", resourceCulture)
            End Get
        End Property
        Public Shared ReadOnly Property Iva() As String
            Get
                Return ResourceManager.GetString("Iva", resourceCulture)
            End Get
        End Property
        Public Shared ReadOnly Property LugarExpedicion() As String
            Get
                Return ResourceManager.GetString("LugarExpedicion", resourceCulture)
            End Get
        End Property
        Public Shared ReadOnly Property Mes() As String
            Get
                Return ResourceManager.GetString("Mes", resourceCulture)
            End Get
        End Property
        Public Shared ReadOnly Property MetodoDePago() As String
            Get
                Return ResourceManager.GetString("MetodoDePago", resourceCulture)
            End Get
        End Property
        Public Shared ReadOnly Property Moneda() As String
            Get
                Return ResourceManager.GetString("Moneda", resourceCulture)
            End Get
        End Property
        Public Shared ReadOnly Property MontoPago() As String
            Get
                Return ResourceManager.GetString("MontoPago", resourceCulture)
            End Get
        End Property
        Public Shared ReadOnly Property Observaciones1() As String
            Get
                Return ResourceManager.GetString("Observaciones1", resourceCulture)
            End Get
        End Property
        Public Shared ReadOnly Property Observaciones2() As String
            Get
                Return ResourceManager.GetString("Observaciones2", resourceCulture)
            End Get
        End Property
        Public Shared ReadOnly Property Observaciones3() As String
            Get
                Return ResourceManager.GetString("Observaciones3", resourceCulture)
            End Get
        End Property
        Public Shared ReadOnly Property Observaciones4() As String
            Get
                Return ResourceManager.GetString("Observaciones4", resourceCulture)
            End Get
        End Property
        Public Shared ReadOnly Property Observaciones5() As String
            Get
                Return ResourceManager.GetString("Observaciones5", resourceCulture)
            End Get
        End Property
        Public Shared ReadOnly Property Origen() As String
            Get
                Return ResourceManager.GetString("Origen", resourceCulture)
            End Get
        End Property
        Public Shared ReadOnly Property PeriodicidadPago() As String
            Get
                Return ResourceManager.GetString("PeriodicidadPago", resourceCulture)
            End Get
        End Property
        Public Shared ReadOnly Property PolizaGenerada() As String
            Get
                Return ResourceManager.GetString("PolizaGenerada", resourceCulture)
            End Get
        End Property
        Public Shared ReadOnly Property RazonSocialEmisor() As String
            Get
                Return ResourceManager.GetString("RazonSocialEmisor", resourceCulture)
            End Get
        End Property
        Public Shared ReadOnly Property RazonSocialReceptor() As String
            Get
                Return ResourceManager.GetString("RazonSocialReceptor", resourceCulture)
            End Get
        End Property
        Public Shared ReadOnly Property resx() As String
            Get
                Return ResourceManager.GetString("resx", resourceCulture)
            End Get
        End Property
        Public Shared ReadOnly Property RFCEmisor() As String
            Get
                Return ResourceManager.GetString("RFCEmisor", resourceCulture)
            End Get
        End Property
        Public Shared ReadOnly Property RFCReceptor() As String
            Get
                Return ResourceManager.GetString("RFCReceptor", resourceCulture)
            End Get
        End Property
        Public Shared ReadOnly Property Serie() As String
            Get
                Return ResourceManager.GetString("Serie", resourceCulture)
            End Get
        End Property
        Public Shared ReadOnly Property Subtotal() As String
            Get
                Return ResourceManager.GetString("Subtotal", resourceCulture)
            End Get
        End Property
        Public Shared ReadOnly Property Sucursal() As String
            Get
                Return ResourceManager.GetString("Sucursal", resourceCulture)
            End Get
        End Property
        Public Shared ReadOnly Property TableName() As String
            Get
                Return ResourceManager.GetString("TableName", resourceCulture)
            End Get
        End Property
        Public Shared ReadOnly Property TipoComprobante() As String
            Get
                Return ResourceManager.GetString("TipoComprobante", resourceCulture)
            End Get
        End Property
        Public Shared ReadOnly Property TipoDeCambio() As String
            Get
                Return ResourceManager.GetString("TipoDeCambio", resourceCulture)
            End Get
        End Property
        Public Shared ReadOnly Property TipoNomina() As String
            Get
                Return ResourceManager.GetString("TipoNomina", resourceCulture)
            End Get
        End Property
        Public Shared ReadOnly Property Total() As String
            Get
                Return ResourceManager.GetString("Total", resourceCulture)
            End Get
        End Property
        Public Shared ReadOnly Property uuid() As String
            Get
                Return ResourceManager.GetString("uuid", resourceCulture)
            End Get
        End Property
        Public Shared ReadOnly Property VersionCFDI() As String
            Get
                Return ResourceManager.GetString("VersionCFDI", resourceCulture)
            End Get
        End Property
        Public Shared ReadOnly Property XML() As String
            Get
                Return ResourceManager.GetString("XML", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
