''' <summary>
''' The general documents' book that ValidaNET's installer creates, where the documents are kept;
''' Guardata's purchase-order check reads its OrdendeCompra.
''' </summary>
Public Class CLS_DocumentoGeneralBAL

    Public Const BookName As String = "COM_DocumentoGeneral"

    Public Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
        Return CoreFoundation.eBook.BusinessLayer.DefaultBooks.DefaultBookStructure.Build(AssemblyName, BookName, "Documentos generales", "1.0.0.0", BookName,
            {("OrdendeCompra", "Orden de compra", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.DATA_ENTERO, 18, False)})
    End Function

End Class
