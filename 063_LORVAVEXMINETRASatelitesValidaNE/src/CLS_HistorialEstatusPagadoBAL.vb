Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

''' <summary>One change of a received CFD's paid status: the status given and the CFD it was given to.</summary>
Public Class CLS_HistorialEstatusPagadoInfo
    Public Property Id As Integer
    Public Property Estatus As String = String.Empty
    Public Property ComprobanteBookId As Integer
    Public Property ComprobanteId As Integer
    Public Property UUID As String = String.Empty
End Class

''' <summary>
''' The HistorialEstatusPagado book: each paid status a received CFD is given (scheduled, paid...),
''' kept as a document of its own.
''' </summary>
Public Class CLS_HistorialEstatusPagadoBAL

    Public Const BookName As String = "HistorialEstatusPagado"

    Public Property ConnectionString As String = LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString

    Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
        Dim Template As New CLS_Template With {.Version = "1.0.0.0", .Description = BookName, .Fields = New CLS_Template_Field_Collection}
        Dim Fields As String()() = {New String() {"Estatus", "TEXTO", "100"}, New String() {"ComprobanteBookId", "NUMERO", "10"},
                                    New String() {"ComprobanteId", "NUMERO", "10"}, New String() {"UUID", "TEXTO", "36"}}
        For i As Integer = 0 To Fields.Length - 1
            Template.Fields.Add(New CLS_Template_Fields With {.SectionType = "E"c, .FieldName = Fields(i)(0), .Description = Fields(i)(0), .FieldType = Fields(i)(1),
                                                              .Length = CInt(Fields(i)(2)), .Coord_X = 5, .Coord_Y = 5 + i * 21, .Width = 112, .TabIndex = i})
        Next
        Dim Book As New CLS_BookInfo With {.Name = BookName, .Description = "Historial del estatus de pago de los comprobantes recibidos", .Status = CLS_BookInfo.eStatus.Active}
        Return New CLS_BookStructure(AssemblyName, Book, "Universo", Template)
    End Function

    ''' <summary>Stores the change as a new document of the book; returns its number.</summary>
    Public Function Insert(ByVal Info As CLS_HistorialEstatusPagadoInfo) As Integer
        Info.Id = CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, New List(Of CLS_FieldValues) From {
            New CLS_FieldValues("Estatus", Info.Estatus), New CLS_FieldValues("ComprobanteBookId", Info.ComprobanteBookId, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Number),
            New CLS_FieldValues("ComprobanteId", Info.ComprobanteId, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Number), New CLS_FieldValues("UUID", Info.UUID)}, Nothing, ConnectionString)
        Return Info.Id
    End Function

End Class
