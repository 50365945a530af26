Namespace BusinessLayer
    ''' <summary>
    ''' Names of the basic reports and of their filters' tags and prompts. The first commit lacks their declarations; each holds its own name.
    ''' </summary>
    Public NotInheritable Class BasicReportsBAL
        Public NotInheritable Class Label
            Public Const CFDIsActvs As String = "CFDIsActvs"
            Public Const CfdiRec As String = "CfdiRec"
            Public Const FactByCust As String = "FactByCust"
            Public Const FactClie As String = "FactClie"
            Public Const ProdClie As String = "ProdClie"
        End Class
        Public NotInheritable Class Name
            Public Const CFDIFacturasRecibidas As String = "CFDIFacturasRecibidas"
            Public Const CFDIsActvs As String = "CFDIsActvs"
            Public Const FacturasClientesMayores As String = "FacturasClientesMayores"
            Public Const FacturasConsecutivo As String = "FacturasConsecutivo"
            Public Const FacturasPorCliente As String = "FacturasPorCliente"
            Public Const ProductoXCliente As String = "ProductoXCliente"
        End Class
        Public NotInheritable Class Tags
            Public Const Cust_Id_Op As String = "Cust_Id_Op"
            Public Const Cust_Id_Type As String = "Cust_Id_Type"
            Public Const Facturas_De_Op As String = "Facturas_De_Op"
            Public Const Id_Company_Op As String = "Id_Company_Op"
            Public Const Id_Company_Type As String = "Id_Company_Type"
            Public Const Prompt_Clie As String = "Prompt_Clie"
            Public Const Prompt_Diot_Filtro3 As String = "Prompt_Diot_Filtro3"
            Public Const Prompt_Diot_Filtro4 As String = "Prompt_Diot_Filtro4"
            Public Const Prompt_Diot_Filtro5 As String = "Prompt_Diot_Filtro5"
            Public Const Prompt_Empresa As String = "Prompt_Empresa"
            Public Const Prompt_Empresa_Diot As String = "Prompt_Empresa_Diot"
            Public Const Prompt_FechaRev As String = "Prompt_FechaRev"
            Public Const Prompt_Periodo As String = "Prompt_Periodo"
            Public Const Tag_CfdiPerio_Prod As String = "Tag_CfdiPerio_Prod"
            Public Const Tag_CfdiPeriodo As String = "Tag_CfdiPeriodo"
            Public Const Tag_Diot_Filtro3 As String = "Tag_Diot_Filtro3"
            Public Const Tag_Diot_Filtro4 As String = "Tag_Diot_Filtro4"
            Public Const Tag_Diot_Filtro5 As String = "Tag_Diot_Filtro5"
            Public Const Tag_Facturas_De As String = "Tag_Facturas_De"
            Public Const Tag_Fecha_Rev As String = "Tag_Fecha_Rev"
            Public Const Tag_Id_Company As String = "Tag_Id_Company"
            Public Const Tag_Id_Company_Consec As String = "Tag_Id_Company_Consec"
            Public Const Tag_Id_Company_Diot As String = "Tag_Id_Company_Diot"
            Public Const Tag_Id_Company_Prod As String = "Tag_Id_Company_Prod"
            Public Const Tag_Id_Customer As String = "Tag_Id_Customer"
            Public Const Tag_Id_Customer_Prod As String = "Tag_Id_Customer_Prod"
        End Class
    End Class
End Namespace
