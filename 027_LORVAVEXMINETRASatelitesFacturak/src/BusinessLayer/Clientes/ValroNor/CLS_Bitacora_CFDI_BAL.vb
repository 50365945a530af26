Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Clientes.ValroNor
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Clientes.ValroNor
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace BusinessLayer.Clientes.ValroNor

    ''' <summary>
    ''' The book of the CFDI log (CLS_Bitacora_CFDI_DAL's): one row per CFDI received, validated and
    ''' sent, with its paths, files and remark.
    ''' </summary>
    Public Class CLS_Bitacora_CFDI_BAL

        Public Const BookTemplateVersion As String = "1.0.0.0"

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Dim Text As String = CLS_Template_Fields.TYPE_String
            Return CoreFoundation.eBook.BusinessLayer.DefaultBooks.DefaultBookStructure.Build(AssemblyName, CLS_Bitacora_CFDI_DAL.BookName, "Bitácora de CFDI", BookTemplateVersion, CLS_Bitacora_CFDI_DAL.BookName, {
                (CLS_Bitacora_CFDI_Info.FieldName.Emisor, "Emisor", Text, 13, False),
                (CLS_Bitacora_CFDI_Info.FieldName.Receptor, "Receptor", Text, 13, False),
                (CLS_Bitacora_CFDI_Info.FieldName.Folio, "Folio", Text, 40, False),
                (CLS_Bitacora_CFDI_Info.FieldName.Serie, "Serie", Text, 25, False),
                (CLS_Bitacora_CFDI_Info.FieldName.UUID, "UUID", Text, 36, False),
                (CLS_Bitacora_CFDI_Info.FieldName.FechaEnvio, "Fecha de envío", "FECHA", 20, False),
                (CLS_Bitacora_CFDI_Info.FieldName.Recibido, "Recibido", "SINO", 1, False),
                (CLS_Bitacora_CFDI_Info.FieldName.Validado, "Validado", "SINO", 1, False),
                (CLS_Bitacora_CFDI_Info.FieldName.Enviado, "Enviado", "SINO", 1, False),
                (CLS_Bitacora_CFDI_Info.FieldName.RutaOrigen, "Ruta de origen", Text, 500, False),
                (CLS_Bitacora_CFDI_Info.FieldName.RutaDestino, "Ruta de destino", Text, 500, False),
                (CLS_Bitacora_CFDI_Info.FieldName.Archivos, "Archivos", Text, 500, False),
                (CLS_Bitacora_CFDI_Info.FieldName.Comentario, "Comentario", Text, 500, False)})
        End Function

    End Class

End Namespace
