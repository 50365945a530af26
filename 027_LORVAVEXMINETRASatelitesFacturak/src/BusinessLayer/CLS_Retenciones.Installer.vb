Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks

Namespace BusinessLayer

    ' The members the installer (CLS_eFacturacion) and the retentions (CLS_RetencionesBAL) call on
    ' the retention books and their catalogues: the books' names, the helps of the catalogues and the
    ' helps their fields take, and the default records. The SAT catalogues of taxes, dividend,
    ' retention and contributor types, states and countries have no records in the repository, so
    ' their InsertarRegistrosDefault adds none (the books are filled by their users or by import).

    Partial Class CLS_TipoImpuesto_BAL
        Public Sub InsertarRegistrosDefault()
        End Sub

        Public Function GetOrCreateHelp() As Integer
            Return DefaultBookStructure.GetOrCreateHelp(CLS_TipoImpuesto_DAL.BookName, "Ayuda Tipo de Impuesto", "Clave", "Descripcion")
        End Function
    End Class

    Partial Class CLS_TipoDividendo_BAL
        Public Sub InsertarRegistrosDefault()
        End Sub

        Public Function GetOrCreateHelp() As Integer
            Return DefaultBookStructure.GetOrCreateHelp(CLS_TipoDividendo_DAL.BookName, "Ayuda Tipo de Dividendo", "Clave", "Descripcion")
        End Function
    End Class

    Partial Class CLS_TipoRetencion_BAL
        Public Sub InsertarRegistrosDefault()
        End Sub

        Public Function GetOrCreateHelp() As Integer
            Return DefaultBookStructure.GetOrCreateHelp(CLS_TipoRetencion_DAL.BookName, "Ayuda Tipo de Retencion", "Clave", "Descripcion")
        End Function

        ''' <summary>The book a field bound to the retention types takes its values from.</summary>
        Public Function GetBindingTable(ByVal BindingField As String) As Integer
            Return New CoreFoundation.eBook.BusinessLayer.CLS_Book().GetId(CLS_TipoRetencion_DAL.BookName)
        End Function
    End Class

    Partial Class CLS_TipoContribuyente_BAL
        Public Sub InsertarRegistrosDefault()
        End Sub
    End Class

    Partial Class CLS_Estado_BAL
        Public Sub InsertarRegistrosDefault()
        End Sub

        Public Function GetOrCreateHelp() As Integer
            Return DefaultBookStructure.GetOrCreateHelp(CLS_Estado_DAL.BookName, "Ayuda Estados Retencion", "Clave", "Descripcion")
        End Function
    End Class

    Partial Class CLS_Pais_BAL
        Public Sub InsertarRegistrosDefault()
        End Sub

        Public Function GetOrCreateHelp() As Integer
            Return DefaultBookStructure.GetOrCreateHelp(CLS_Pais_DAL.BookName, "Ayuda Paises Retencion", "Clave", "Descripcion")
        End Function
    End Class

    Partial Class CLS_TIpoPago_BAL
        ''' <summary>The payment types every retention may take (the data class's default records).</summary>
        Public Sub VerifyDefaults()
            Call New CLS_TipoPago_DAL().verifyDefaultRegisters()
        End Sub

        Public Function GetOrCreateHelp() As Integer
            Return DefaultBookStructure.GetOrCreateHelp(CLS_TipoPago_DAL.BookName, "Ayuda Tipo de Pago Retencion", "Tipo_De_Pago", "Tipo_De_Pago")
        End Function
    End Class

    Partial Class CLS_TipoNacionalidad_BAL
        ''' <summary>The nationalities of a retention's receiver (the data class's default records).</summary>
        Public Sub VerifyDefaults()
            Call New CLS_TipoNacionalidad_DAL().verifyDefaultRegisters()
        End Sub

        Public Function GetOrCreateHelp() As Integer
            Return DefaultBookStructure.GetOrCreateHelp(CLS_TipoNacionalidad_DAL.BookName, "Ayuda Nacionalidad", "Nacionalidad", "Nacionalidad")
        End Function
    End Class

    Partial Class CLS_DividendosBAL
        Public Const BookName As String = CLS_Dividendos_DAL.BookName

        ''' <summary>The dividend type field takes the dividend types' help.</summary>
        Public Sub VerifyHelpInFields()
            DefaultBookStructure.SetFieldHelp(BookName, "CveTipDivOUtil", New CLS_TipoDividendo_BAL().GetOrCreateHelp())
        End Sub
    End Class

    Partial Class CLS_PagosaExtranjerosBAL
        Public Const BookName As String = CLS_PagosaExtranjeros_DAL.BookName

        ''' <summary>The country of fiscal residence takes the countries' help.</summary>
        Public Sub VerifyHelpInFields()
            DefaultBookStructure.SetFieldHelp(BookName, "PaisDeResidPara", New CLS_Pais_BAL().GetOrCreateHelp())
        End Sub
    End Class

    Partial Class CLS_PremiosBAL
        Public Const BookName As String = CLS_Premios_DAL.BookName

        ''' <summary>The federal entity of the prize takes the states' help.</summary>
        Public Sub VerifyHelpInFields()
            DefaultBookStructure.SetFieldHelp(BookName, "EntidadFederati", New CLS_Estado_BAL().GetOrCreateHelp())
        End Sub
    End Class

End Namespace
