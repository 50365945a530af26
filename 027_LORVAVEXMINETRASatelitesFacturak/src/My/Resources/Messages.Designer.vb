Namespace My
    ''' <summary>
    ''' Messages the code reads; the report names hold the names Guardata's options look their reports up by, the
    ''' other texts, which the first commit lacks, are their own key names.
    ''' </summary>
    Friend NotInheritable Class Messages
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then resourceMan = New Global.System.Resources.ResourceManager("LORVAVEX.MINETRA.Satelites.Facturak.Messages", GetType(Messages).Assembly)
                Return resourceMan
            End Get
        End Property

        Friend Shared ReadOnly Property eBook_Control_List_Values() As String
            Get
                Return ResourceManager.GetString("eBook_Control_List_Values", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property eBook_Control_Textbox() As String
            Get
                Return ResourceManager.GetString("eBook_Control_Textbox", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property eBook_Operator_Equals() As String
            Get
                Return ResourceManager.GetString("eBook_Operator_Equals", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property eBook_Operator_Like() As String
            Get
                Return ResourceManager.GetString("eBook_Operator_Like", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property GetOrCreateGetReporteComprasAnualGeneric_ReportName1() As String
            Get
                Return ResourceManager.GetString("GetOrCreateGetReporteComprasAnualGeneric_ReportName1", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property GetOrCreateGetReporteComprasAnualGeneric_ReportName2() As String
            Get
                Return ResourceManager.GetString("GetOrCreateGetReporteComprasAnualGeneric_ReportName2", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property GetOrCreateGetReporteVentasAnualGeneric_eBookControlType1() As String
            Get
                Return ResourceManager.GetString("GetOrCreateGetReporteVentasAnualGeneric_eBookControlType1", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property GetOrCreateGetReporteVentasAnualGeneric_eBookOperator1() As String
            Get
                Return ResourceManager.GetString("GetOrCreateGetReporteVentasAnualGeneric_eBookOperator1", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property GetOrCreateGetReporteVentasAnualGeneric_Name1() As String
            Get
                Return ResourceManager.GetString("GetOrCreateGetReporteVentasAnualGeneric_Name1", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property GetOrCreateGetReporteVentasAnualGeneric_Prompt1() As String
            Get
                Return ResourceManager.GetString("GetOrCreateGetReporteVentasAnualGeneric_Prompt1", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property GetOrCreateGetReporteVentasAnualGeneric_ReportDescription() As String
            Get
                Return ResourceManager.GetString("GetOrCreateGetReporteVentasAnualGeneric_ReportDescription", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property GetOrCreateGetReporteVentasAnualGeneric_ReportName1() As String
            Get
                Return ResourceManager.GetString("GetOrCreateGetReporteVentasAnualGeneric_ReportName1", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property GetOrCreateGetReporteVentasAnualGeneric_ReportName2() As String
            Get
                Return ResourceManager.GetString("GetOrCreateGetReporteVentasAnualGeneric_ReportName2", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ReportColunm_IdCliente() As String
            Get
                Return ResourceManager.GetString("ReportColunm_IdCliente", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ReportColunm_IdEmpresa() As String
            Get
                Return ResourceManager.GetString("ReportColunm_IdEmpresa", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ReportColunm_IDSucursal() As String
            Get
                Return ResourceManager.GetString("ReportColunm_IDSucursal", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ReportColunm_NombreCliente() As String
            Get
                Return ResourceManager.GetString("ReportColunm_NombreCliente", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ReportColunm_NombreEmpers() As String
            Get
                Return ResourceManager.GetString("ReportColunm_NombreEmpers", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ReportColunm_NombreSucursal() As String
            Get
                Return ResourceManager.GetString("ReportColunm_NombreSucursal", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ReportColunm_Product() As String
            Get
                Return ResourceManager.GetString("ReportColunm_Product", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ReportComprasProductos_ReportName_CFDI() As String
            Get
                Return ResourceManager.GetString("ReportComprasProductos_ReportName_CFDI", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ReportComprasProductos_ReportName_CHQ() As String
            Get
                Return ResourceManager.GetString("ReportComprasProductos_ReportName_CHQ", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ReportComprasProveedores_ReportName_CFDI() As String
            Get
                Return ResourceManager.GetString("ReportComprasProveedores_ReportName_CFDI", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ReportComprasProveedores_ReportName_CHQ() As String
            Get
                Return ResourceManager.GetString("ReportComprasProveedores_ReportName_CHQ", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ReportIngresosEgresos_QuestionPrompt() As String
            Get
                Return ResourceManager.GetString("ReportIngresosEgresos_QuestionPrompt", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ReportIngresosEgresos_ReportName_CFDI() As String
            Get
                Return ResourceManager.GetString("ReportIngresosEgresos_ReportName_CFDI", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ReportIngresosEgresos_ReportName_CHQ() As String
            Get
                Return ResourceManager.GetString("ReportIngresosEgresos_ReportName_CHQ", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ReportIngresosEgresos_ScripCFDI() As String
            Get
                Return ResourceManager.GetString("ReportIngresosEgresos_ScripCFDI", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ReportIngresosEgresos_ScripCFDI_CHQ() As String
            Get
                Return ResourceManager.GetString("ReportIngresosEgresos_ScripCFDI_CHQ", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ReportProductosAnual_ReportName_CFDI() As String
            Get
                Return ResourceManager.GetString("ReportProductosAnual_ReportName_CFDI", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ReportProductosAnual_ReportName_CHQ() As String
            Get
                Return ResourceManager.GetString("ReportProductosAnual_ReportName_CHQ", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ReportVentasAnual_ReportName_CFDI() As String
            Get
                Return ResourceManager.GetString("ReportVentasAnual_ReportName_CFDI", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ReportVentasAnual_ReportName_CHQ() As String
            Get
                Return ResourceManager.GetString("ReportVentasAnual_ReportName_CHQ", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ReportVentasClientes8020_ReportName_CFDI() As String
            Get
                Return ResourceManager.GetString("ReportVentasClientes8020_ReportName_CFDI", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ReportVentasClientes8020_ReportName_CHQ() As String
            Get
                Return ResourceManager.GetString("ReportVentasClientes8020_ReportName_CHQ", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ReportVentasProductos8020_ReportName_CFDI() As String
            Get
                Return ResourceManager.GetString("ReportVentasProductos8020_ReportName_CFDI", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ReportVentasProductos8020_ReportName_CHQ() As String
            Get
                Return ResourceManager.GetString("ReportVentasProductos8020_ReportName_CHQ", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
