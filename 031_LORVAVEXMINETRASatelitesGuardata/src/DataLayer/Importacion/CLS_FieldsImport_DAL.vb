Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Importacion

Namespace DataLayer.Importacion
    ''' <summary>
    ''' The field equivalences of the import (book gFieldsImport): one document per product and pair
    ''' of books, its lines the origin and destination fields.
    ''' </summary>
    Public Class CLS_FieldsImport_DAL

        Public Const BookName As String = "gFieldsImport"

        Public Property ConnectionString As String

        Public Sub New(Optional ConnectionString As String = "")
            Me.ConnectionString = If(String.IsNullOrWhiteSpace(ConnectionString), PROCNASA.[GLOBAL].CONFIG?.SystemConnectionString, ConnectionString)
        End Sub

        Private Function Maestra() As CLS_MAESTRA
            Return New CLS_MAESTRA With {.ConnectionString = ConnectionString}
        End Function

        Private Function Select_(table As String, where As String, value As Object) As DataTable
            Return SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE {1} ORDER BY NUM_DOC", table, where), New Hashtable From {{"@p0", value}}, ConnectionString, 0)
        End Function

        Private Function GetEntityObject(row As DataRow) As CLS_FieldsImport_Info
            Dim info As New CLS_FieldsImport_Info With {
                .ID = CInt(row(CLS_FieldsImport_Info.FieldNames.ID)),
                .Producto = row(CLS_FieldsImport_Info.FieldNames.Producto).ToString,
                .BookOrigen = row(CLS_FieldsImport_Info.FieldNames.BookOrigen).ToString,
                .BookDestino = row(CLS_FieldsImport_Info.FieldNames.BookDestino).ToString,
                .BookDestinoInterno = row(CLS_FieldsImport_Info.FieldNames.BookDestinoInterno).ToString,
                .Detalle = New List(Of CLS_FieldsImportDetail_Info)}
            For Each line As DataRow In Select_(Maestra().GetDetailTableName(BookName), "NUM_DOC = @p0", info.ID).Rows
                info.Detalle.Add(New CLS_FieldsImportDetail_Info With {
                    .CampoOrigen = line(CLS_FieldsImportDetail_Info.FieldNames.CampoOrigen).ToString,
                    .CampoDestino = line(CLS_FieldsImportDetail_Info.FieldNames.CampoDestino).ToString,
                    .TipoCampo = line(CLS_FieldsImportDetail_Info.FieldNames.TipoCampo).ToString,
                    .Parametro = line(CLS_FieldsImportDetail_Info.FieldNames.Parametro).ToString})
            Next
            Return info
        End Function

        Public Function GetEntityObject(Id As Integer) As CLS_FieldsImport_Info
            Dim table As DataTable = Select_(Maestra().GetHeaderTableName(BookName), "NUM_DOC = @p0", Id)
            Return If(table.Rows.Count = 0, Nothing, GetEntityObject(table.Rows(0)))
        End Function

        Public Function GetFieldsByProduct(productName As String) As List(Of CLS_FieldsImport_Info)
            Dim result As New List(Of CLS_FieldsImport_Info)
            For Each row As DataRow In Select_(Maestra().GetHeaderTableName(BookName), "NUM_DOC > 0 AND Producto = @p0", productName).Rows
                result.Add(GetEntityObject(row))
            Next
            Return result
        End Function

        Private Shared Function Header(info As CLS_FieldsImport_Info) As List(Of CLS_FieldValues)
            Return New List(Of CLS_FieldValues) From {
                New CLS_FieldValues(CLS_FieldsImport_Info.FieldNames.Producto, info.Producto),
                New CLS_FieldValues(CLS_FieldsImport_Info.FieldNames.BookOrigen, info.BookOrigen),
                New CLS_FieldValues(CLS_FieldsImport_Info.FieldNames.BookDestino, info.BookDestino),
                New CLS_FieldValues(CLS_FieldsImport_Info.FieldNames.BookDestinoInterno, info.BookDestinoInterno)}
        End Function

        Private Shared Function Lines(info As CLS_FieldsImport_Info) As List(Of List(Of CLS_FieldValues))
            Return If(info.Detalle, New List(Of CLS_FieldsImportDetail_Info)).Select(Function(d) New List(Of CLS_FieldValues) From {
                New CLS_FieldValues(CLS_FieldsImportDetail_Info.FieldNames.CampoOrigen, d.CampoOrigen),
                New CLS_FieldValues(CLS_FieldsImportDetail_Info.FieldNames.CampoDestino, d.CampoDestino),
                New CLS_FieldValues(CLS_FieldsImportDetail_Info.FieldNames.TipoCampo, d.TipoCampo),
                New CLS_FieldValues(CLS_FieldsImportDetail_Info.FieldNames.Parametro, d.Parametro)}).ToList()
        End Function

        Public Function Insert(info As CLS_FieldsImport_Info) As Integer
            Return Functions.InsertinBook(BookName, Header(info), Lines(info), ConnectionString)
        End Function

        Public Function Update(info As CLS_FieldsImport_Info) As Integer
            Return Functions.UpdateinBook(BookName, Header(info), Lines(info), info.ID, ConnectionString)
        End Function

        Private Function Delete(table As String, Id As Integer) As Integer
            Dim command As New SqlClient.SqlCommand(String.Format("DELETE FROM {0} WHERE NUM_DOC = @p0", table))
            command.Parameters.AddWithValue("@p0", Id)
            Return SqlHelper.ExecuteNonQuery(command, ConnectionString)
        End Function

        Public Function DeleteHeaderTable(Id As Integer) As Integer
            Return Delete(Maestra().GetHeaderTableName(BookName), Id)
        End Function

        Public Function DeleteDetailTable(Id As Integer) As Integer
            Return Delete(Maestra().GetDetailTableName(BookName), Id)
        End Function

    End Class
End Namespace
