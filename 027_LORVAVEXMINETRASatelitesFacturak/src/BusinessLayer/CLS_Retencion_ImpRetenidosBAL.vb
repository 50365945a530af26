Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks

Namespace BusinessLayer

    ''' <summary>
    ''' The book of a retention's withheld taxes (one row per tax, keyed by the retention's idRet):
    ''' base, tax, amount withheld and payment type.
    ''' </summary>
    Public Class CLS_Retencion_ImpRetenidosBAL

        Public Const BookName As String = "Retencion_ImpRetenidos"

        Public Const BookTemplateVersion As String = "1.0.0.0"

        Public Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Return DefaultBookStructure.Build(AssemblyName, BookName, BookName, BookTemplateVersion, BookName, {
                ("idRet", "idRet", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 30, True),
                ("BaseImp", "BaseImp", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 30, False),
                ("Impuesto", "Impuesto", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 30, False),
                ("montoRet", "montoRet", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 30, False),
                ("TipoPagoRet", "TipoPagoRet", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False)})
        End Function

        ''' <summary>The tax takes the taxes' help, the payment type the payment types' help.</summary>
        Public Sub VerifyHelpInFields()
            DefaultBookStructure.SetFieldHelp(BookName, "Impuesto", New CLS_TipoImpuesto_BAL().GetOrCreateHelp())
            DefaultBookStructure.SetFieldHelp(BookName, "TipoPagoRet", New CLS_TIpoPago_BAL().GetOrCreateHelp())
        End Sub

    End Class

End Namespace
