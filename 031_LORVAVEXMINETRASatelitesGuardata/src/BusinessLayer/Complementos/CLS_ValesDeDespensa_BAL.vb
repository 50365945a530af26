Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Complementos

Namespace BusinessLayer.Complementos
    ''' <summary>
    ''' Business side of the food-voucher complements of imported receipts: each call is handed on to
    ''' CLS_ValesDeDespensa_DAL. The first commit lacks this class; written from the Guardata program's imports.
    ''' </summary>
    Public Class CLS_ValesDeDespensa_BAL
        Private ReadOnly dq As New CLS_ValesDeDespensa_DAL

        ''' <summary>Inserts the complement (with its lines) when it has no Id, else updates it; returns its Id.</summary>
        Public Function Save(ByVal ValesDeDespensaInfo As CLS_ValesDeDespensa_Info) As Integer
            If ValesDeDespensaInfo.Id > 0 Then
                dq.Update(ValesDeDespensaInfo)
                Return ValesDeDespensaInfo.Id
            End If
            Return dq.Insert(ValesDeDespensaInfo)
        End Function

        ''' <summary>
        ''' The structure of the book (the food-voucher complements of the imported receipts, with their lines) with the columns the data class writes, for the installers that create the
        ''' books (AuditaNET's).
        ''' </summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Dim Fields As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Field_Collection
            Dim Y As Integer = 5
            For Each Column As String In "version:NUMERO:E tipoOperacion:TEXTO:E registroPatronal:TEXTO:E numeroDeCuenta:TEXTO:E total:NUMERO:E UUID:TEXTO:E identificador:TEXTO:D fecha:FECHA:D rfc:TEXTO:D curp:TEXTO:D nombre:TEXTO:D numSeguridadSocial:TEXTO:D importe:NUMERO:D".Split(" "c)
                Dim Part() As String = Column.Split(":"c)
                Fields.Add(New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With {.Coord_X = 5, .Coord_Y = Y, .Description = Part(0), .FieldName = Part(0),
                    .FieldType = Part(1), .Length = If(Part(1) = "TEXTO", 250, 18), .Width = 200, .SectionType = Part(2)(0), .TabIndex = Fields.Count + 1})
                Y += 20
            Next
            Dim Book As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo With {.Name = CLS_ValesDeDespensa_DAL.BookName, .Description = CLS_ValesDeDespensa_DAL.BookName, .HeaderTableName = CLS_ValesDeDespensa_DAL.BookName, .ActualFolio = 1, .InitialFolio = 1}
            Return New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssemblyName, Book, "", New CoreFoundation.eBook.BusinessLayer.CLS_Template With {.Description = CLS_ValesDeDespensa_DAL.BookName, .Version = "1.0.0.0", .Fields = Fields})
        End Function
    End Class
End Namespace
