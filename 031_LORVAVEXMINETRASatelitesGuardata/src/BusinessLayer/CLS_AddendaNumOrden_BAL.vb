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
    End Class
End Namespace
