Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Clientes.ValroNor

Namespace BusinessLayer.Clientes.ValroNor
    ''' <summary>
    ''' Business side of the CFDI log, the book that CLS_Bitacora_CFDI_DAL writes and frmBitacoraCFDI
    ''' lists: its structure, for the installer that creates it.
    ''' </summary>
    Public Class CLS_Bitacora_CFDI_BAL
        Public Const BookTemplateVersion As String = "1.0.0.0"

        ''' <summary>The book and its template: its fields as text, as the log writes its dates and flags.</summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Dim Names As String() = {BitacoraCFDI_Field.Emisor, BitacoraCFDI_Field.Receptor, BitacoraCFDI_Field.Folio, BitacoraCFDI_Field.Serie,
                BitacoraCFDI_Field.UUID, BitacoraCFDI_Field.FechaEnvio, BitacoraCFDI_Field.Recibido, BitacoraCFDI_Field.Validado,
                BitacoraCFDI_Field.Enviado, BitacoraCFDI_Field.RutaOrigen, BitacoraCFDI_Field.RutaDestino, BitacoraCFDI_Field.Archivos,
                BitacoraCFDI_Field.Comentario}
            Return CoreFoundation.eBook.BusinessLayer.DefaultBooks.DefaultBookStructure.Build(AssemblyName, CLS_Bitacora_CFDI_DAL.BookName, "Bitácora de CFDI", BookTemplateVersion, CLS_Bitacora_CFDI_DAL.BookName,
                Names.Select(Function(Name) (Name, Name, CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 500, False)).ToArray())
        End Function
    End Class
End Namespace
