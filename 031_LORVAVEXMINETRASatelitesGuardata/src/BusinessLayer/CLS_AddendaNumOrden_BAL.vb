Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects

Namespace BusinessLayer
    ''' <summary>
    ''' Writes the order number of an imported receipt's addenda to the AddendaNumOrden book. The first commit
    ''' lacks this class; written from the Guardata program's imports.
    ''' </summary>
    Public Class CLS_AddendaNumOrden_BAL
        Public Const BookName As String = "AddendaNumOrden"

        Public Property ConnectionString As String = If(LORVAVEX.EVRERA.GLOBAL.CONFIG Is Nothing, Nothing, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)

        ''' <summary>Inserts the order number when it has no Id, else updates it; returns its Id.</summary>
        Public Function Save(ByVal Info As CLS_AddendaNumOrden_Info) As Integer
            Dim Values As New List(Of CLS_FieldValues) From {
                New CLS_FieldValues(CLS_AddendaNumOrden_Info.FieldNames.UUID, Info.UUID),
                New CLS_FieldValues(CLS_AddendaNumOrden_Info.FieldNames.numOrden, Info.numOrden)}
            If Info.Id > 0 Then
                Functions.UpdateinBook(BookName, Values, Nothing, Info.Id, ConnectionString)
                Return Info.Id
            End If
            Info.Id = Functions.InsertinBook(BookName, Values, Nothing, ConnectionString)
            Return Info.Id
        End Function

        ''' <summary>
        ''' The structure of the book (the purchase-order numbers of the imported receipts' addenda) with the columns the data class writes, for the installers that create the
        ''' books (AuditaNET's).
        ''' </summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Dim Fields As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Field_Collection
            Dim Y As Integer = 5
            For Each Column As String In "UUID:TEXTO:E NumOrden:TEXTO:E".Split(" "c)
                Dim Part() As String = Column.Split(":"c)
                Fields.Add(New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With {.Coord_X = 5, .Coord_Y = Y, .Description = Part(0), .FieldName = Part(0),
                    .FieldType = Part(1), .Length = If(Part(1) = "TEXTO", 250, 18), .Width = 200, .SectionType = Part(2)(0), .TabIndex = Fields.Count + 1})
                Y += 20
            Next
            Dim Book As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo With {.Name = BookName, .Description = BookName, .HeaderTableName = BookName, .ActualFolio = 1, .InitialFolio = 1}
            Return New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssemblyName, Book, "", New CoreFoundation.eBook.BusinessLayer.CLS_Template With {.Description = BookName, .Version = "1.0.0.0", .Fields = Fields})
        End Function
    End Class
End Namespace
