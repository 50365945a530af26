' Exposes master-record queries and saves by passing arguments straight to gMaestraDAL or dd, and
' many methods rewrap any failure in a new plain Exception that keeps only the message. Save
' updates an existing record, or inserts a new one, attaches a PDF from disk through
' CLS_FileAttach, then updates the record again so its IdPDF is stored. GetMaestraOutputFileName
' builds a file name by replacing {MAESTRA.column} placeholders with values from the record's row,
' falling back to the UUID. CambiarTipoFecha moves a record's month and year to either its
' stamping date or its billing date, using GetStrMesFromDate for the Spanish month name.
Imports System.IO
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.Data
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.GLOBAL

Namespace Business
Partial Public Class CLS_gMaestraBAL

    ''' <summary>
    ''' The default Origen is a comma-separated list of quoted labels, passed unchanged to the DAL.
    ''' </summary>
    Public Function GetDTbyMesAño(Mes As String, Anio As Integer, IncludeCancelled As Boolean, FieldName As CLS_gMaestraInfo.FieldNames, Optional ByVal Origen As String = "'Clientes','Proveedores','Recibos de Nómina'") As DataTable
        Return gMaestraDAL.GetDTbyMesAño(Mes, Anio, IncludeCancelled, FieldName, Origen)
    End Function

    ''' <summary>
    ''' Connection is ByRef, so the DAL may reassign the caller's connection variable; the Boolean
    ''' is whatever the DAL returns.
    ''' </summary>
    Public Function GetDTbyMesAñoCalculado(Mes As String, Anio As Integer, IncludeCancelled As Boolean, Origen As String, FieldName As CLS_gMaestraInfo.FieldNames, ByRef Connection As SqlClient.SqlConnection) As Boolean
        Return gMaestraDAL.GetDTbyMesAñoCalculado(Mes, Anio, IncludeCancelled, Origen, FieldName, Connection)
    End Function

    Public Function GetNCDtByUUIDs(Anio As Integer, Mes As Integer, UUIDs As String, FieldsMaestra As CLS_gMaestraInfo.FieldNames, FieldsComprobante As CLS_gComprobanteInfo.FieldNames) As DataTable
        Return gMaestraDAL.GetNCDtByUUIDs(Anio, Mes, UUIDs, FieldsMaestra, FieldsComprobante)
    End Function

    Public Function GetNCDtByUUIDs2(Anio As Integer, Mes As Integer, TableName As String, FieldsMaestra As CLS_gMaestraInfo.FieldNames, FieldsComprobante As CLS_gComprobanteInfo.FieldNames, ByRef Connection As SqlClient.SqlConnection) As DataTable
        Return gMaestraDAL.GetNCDtByUUIDs2(Anio, Mes, TableName, FieldsMaestra, FieldsComprobante, Connection)
    End Function

    Public Function GetNCDtByUUIDsCalculado(Anio As Integer, Mes As Integer, FieldsMaestra As CLS_gMaestraInfo.FieldNames, FieldsComprobante As CLS_gComprobanteInfo.FieldNames, ByRef Connection As SqlClient.SqlConnection) As DataTable
        Return gMaestraDAL.GetNCDtByUUIDsCalculado(Anio, Mes, FieldsMaestra, FieldsComprobante, Connection)
    End Function

    ''' <summary>
    ''' CType converts the DAL result, so the call throws if that result cannot be converted to a
    ''' DataTable.
    ''' </summary>
    Public Function GetDtTotalesCalculado(ByRef Connection As SqlClient.SqlConnection) As DataTable
        Return CType(gMaestraDAL.GetDtTotalesCalculado(Connection), DataTable)
    End Function

    ''' <summary>
    ''' Any failure, or an empty format, yields the bare UUID rather than an exception.
    ''' </summary>
    Public Function GetMaestraOutputFileName(gMaestraInfo As CLS_gMaestraInfo, OutputFormat As String) As String
        Dim _auxText As String
        Dim result As String
        Dim dt As System.Data.DataTable

        If String.IsNullOrEmpty(OutputFormat) Then
            Return gMaestraInfo.UUID
        End If

        _auxText = gMaestraInfo.UUID
        Try
            ' Only the first row is read; an empty table makes Rows(0) throw, which lands in the
            ' Catch and returns the UUID.
            dt = gMaestraDAL.GetDtMaestraById(gMaestraInfo.ID)
            _auxText = OutputFormat

            ' iterar el maestra y encontrar las marcas de {Maestra.atributo}, y sustituir con el texto
            For Each dc As System.Data.DataColumn In dt.Columns
                ' Doubled braces in String.Format give literal braces, so a column named Folio
                ' yields the key "{Maestra.Folio}".
                Dim ColumnName = String.Format("{{Maestra.{0}}}", dc.ColumnName)
                result = dt.Rows(0).Item(dc.ColumnName).ToString
                Dim _date As Date
                ' Any value Date.TryParse accepts under the current culture is reduced to
                ' yyyyMMdd, dropping the time part.
                If Date.TryParse(result, _date) Then
                    result = _date.ToString("yyyyMMdd")
                    result = result.Replace(":", String.Empty)
                End If
                ' The search key is upper-cased and String.Replace is case-sensitive, so only
                ' upper-case placeholders match: with Folio = "123", "F_{MAESTRA.FOLIO}" becomes
                ' "F_123", while "F_{Maestra.Folio}" is left as is.
                _auxText = _auxText.Replace(ColumnName.ToString.Trim.ToUpper, result.ToString.Trim)
            Next

            Return _auxText

        Catch
            Return gMaestraInfo.UUID
        End Try
    End Function
    Public Function GetEntityObjectsbyAño(Anio As Integer) As List(Of CLS_gMaestraInfo)
        Return gMaestraDAL.GetEntityObjectsbyAño(Anio)
    End Function

    Public Function GetEntityObjectsbyAño(Anio As Integer, FieldName As CLS_gMaestraInfo.FieldNames) As List(Of CLS_gMaestraInfo)
        Return gMaestraDAL.GetEntityObjectsbyAño(Anio, FieldName)
    End Function

    Public Function GetDTbyAño(Anio As Integer) As DataTable
        Return gMaestraDAL.GetDTbyAño(Anio)
    End Function

    Public Function GetDTbyAño(Anio As Integer, FieldName As CLS_gMaestraInfo.FieldNames) As DataTable
        Return gMaestraDAL.GetDTbyAño(Anio, FieldName)
    End Function

    ''' <summary>
    ''' The rethrown exception carries only the original message, as a plain Exception; the same
    ''' wrapping repeats in the methods below that use Try.
    ''' </summary>
    Public Overridable Function GetEntityObjects() As List(Of CLS_gMaestraInfo)
        Try
            Return dd.GetEntityObjects()
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    Public Function GetEntityObjectsByUUID(UUID As String) As CLS_gMaestraInfo
        Try
            Return dd.GetEntityObjectsByUUID(UUID)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    Public Function GetEntityObjectsByUUID(UUID As String, conn As String) As CLS_gMaestraInfo
        Try
            Return dd.GetEntityObjectsByUUID(UUID, conn)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' This overload has no Try block, so exceptions from the transactional call reach the caller
    ''' unchanged.
    ''' </summary>
    Public Function GetEntityObjectsByUUID(UUID As String, Transaction As CLS_SqlCommandWithTransaction) As CLS_gMaestraInfo
        Return dd.GetEntityObjectsByUUID(UUID, Transaction)
    End Function

    ''' <summary>
    ''' This overload goes to gMaestraDAL instead of dd.
    ''' </summary>
    Public Function GetEntityObjectsByUUID(UUID As String, FieldName As CLS_gMaestraInfo.FieldNames) As CLS_gMaestraInfo
        Try
            Return gMaestraDAL.GetEntityObjectsByUUID(UUID, FieldName)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    Public Function GetComprobanteId(UUID As String) As Integer
        Try
            Return gMaestraDAL.GetComprobanteId(UUID)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    Public Overridable Function GetEntityObjectsNoContablilizadas() As List(Of CLS_gMaestraInfo)
        Return dd.GetEntityObjectsNoContablilizadas
    End Function

    Public Function GetEntityObjectsbyMesAñoDt(Mes As String, Anio As Integer) As DataTable
        Try
            Return dd.GetEntityObjectsbyMesAñoDt(Mes, Anio)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    Public Function GetEntityObjectsbyMesAñoDt(Mes As String, Anio As Integer, FieldName As CLS_gMaestraInfo.FieldNames) As DataTable
        Try
            Return gMaestraDAL.GetEntityObjectsbyMesAñoDt(Mes, Anio, FieldName)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' A positive id means the record exists; zero or negative counts as absent. Failures are
    ''' wrapped twice, once in GetComprobanteId and again here.
    ''' </summary>
    Public Overridable Function ExistComprobante(UUID As String) As Boolean
        Try
            Dim result = GetComprobanteId(UUID)
            Return result > 0
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' An existing record (ID &gt; 0) is only updated and its ID returned, with FullFileNAme
    ''' ignored. A Nothing record skips every branch, so the function returns the Integer default of
    ''' 0.
    ''' </summary>
    Public Overridable Function Save(gMaestraInfo As CLS_gMaestraInfo, FullFileNAme As String, Transaction As CLS_SqlCommandWithTransaction, conn As String) As Integer
        Dim ID As Integer
        If gMaestraInfo IsNot Nothing Then
            If gMaestraInfo.ID > 0 Then
                If Transaction Is Nothing Then
                    dd.Update(gMaestraInfo, conn)
                Else
                    dd.Update(gMaestraInfo, Transaction)
                End If
                Return gMaestraInfo.ID
            End If
            ID = 0
            If Transaction Is Nothing Then
                ID = dd.Insert(gMaestraInfo, conn)
            Else
                ' On the transactional path the return of Insert is ignored and the ID is read
                ' back from gMaestraInfo.ID, so that path depends on the insert setting the ID on
                ' the object.
                dd.Insert(gMaestraInfo, Transaction)
                ID = gMaestraInfo.ID
            End If
            ' The new ID is written back so the closing Update targets the inserted row.
            gMaestraInfo.ID = ID
            ' Under a transaction the attachment is tried even when ID is 0; without one, a failed
            ' insert (ID 0) skips it. Or evaluates both operands.
            If Not String.IsNullOrEmpty(FullFileNAme) AndAlso (ID > 0 Or Transaction IsNot Nothing) Then
                ' "{" is stripped before the existence check, the read and the naming:
                ' "C:\out\{abc.pdf" is checked and read as "C:\out\abc.pdf" and stored as
                ' "abc.pdf", the text after the last backslash.
                If File.Exists(FullFileNAme.Replace("{", String.Empty)) Then
                    'guardar el PDF 
                    Dim eBookCOntrol As New CLS_FileAttach With {.ConnectionString = CONFIG.SystemConnectionString}
                    Dim FileAttachInfo As New CLS_FileAttachInfo
                    FileAttachInfo.AttachDate = Now.Date
                    FileAttachInfo.IdSec = ID
                    ' Every attachment is filed under the fixed label "Recibos de Nómina" and
                    ' linked to the record by IdSec.
                    FileAttachInfo.ProgramSec = "Recibos de Nómina"
                    'quitar los  apostrofos 
                    FileAttachInfo.FileName = FullFileNAme.Split("\").Last.Replace("{", String.Empty)
                    FileAttachInfo.FileData = File.ReadAllBytes(FullFileNAme.Replace("{", String.Empty))
                    FileAttachInfo.ContentType = "pdf"
                    Dim result = eBookCOntrol.Save(FileAttachInfo)
                    ' IdPDF changes only when the attachment save returns a positive id.
                    If result > 0 Then
                        'asignar la imagen a la poliza 
                        gMaestraInfo.IdPDF = result
                    End If
                End If
            End If
            ' This second update runs for every new record, with or without an attachment, so it
            ' is what persists IdPDF.
            If Transaction Is Nothing Then
                dd.Update(gMaestraInfo, conn)
            Else
                dd.Update(gMaestraInfo, Transaction)
            End If
            Return ID
        End If
    End Function

    ''' <summary>
    ''' Same flow as the overload above, using the default-connection calls of dd; here the
    ''' transactional Insert's return value is taken as the ID.
    ''' </summary>
    Public Overridable Function Save(gMaestraInfo As CLS_gMaestraInfo, FullFileNAme As String, Transaction As CLS_SqlCommandWithTransaction) As Integer
        Dim ID As Integer
        If gMaestraInfo IsNot Nothing Then
            If gMaestraInfo.ID > 0 Then
                If Transaction Is Nothing Then
                    dd.Update(gMaestraInfo)
                Else
                    dd.Update(gMaestraInfo, Transaction)
                End If
                Return gMaestraInfo.ID
            End If
            ID = 0
            If Transaction Is Nothing Then
                ID = dd.Insert(gMaestraInfo)
            Else
                ID = dd.Insert(gMaestraInfo, Transaction)
            End If
            gMaestraInfo.ID = ID
            If Not String.IsNullOrEmpty(FullFileNAme) AndAlso (ID > 0 Or Transaction IsNot Nothing) Then
                If File.Exists(FullFileNAme.Replace("{", String.Empty)) Then
                    'guardar el PDF 
                    Dim eBookCOntrol As New CLS_FileAttach With {.ConnectionString = CONFIG.SystemConnectionString}
                    Dim FileAttachInfo As New CLS_FileAttachInfo
                    FileAttachInfo.AttachDate = Now.Date
                    FileAttachInfo.IdSec = ID
                    FileAttachInfo.ProgramSec = "Recibos de Nómina"
                    'quitar los  apostrofos 
                    FileAttachInfo.FileName = FullFileNAme.Split("\").Last.Replace("{", String.Empty)
                    FileAttachInfo.FileData = File.ReadAllBytes(FullFileNAme.Replace("{", String.Empty))
                    FileAttachInfo.ContentType = "pdf"
                    Dim result = eBookCOntrol.Save(FileAttachInfo)
                    If result > 0 Then
                        'asignar la imagen a la poliza 
                        gMaestraInfo.IdPDF = result
                    End If
                End If

            End If

            If Transaction Is Nothing Then
                dd.Update(gMaestraInfo)
            Else
                dd.Update(gMaestraInfo, Transaction)
            End If
            Return ID
        End If
    End Function

    Public Overridable Function Delete(Id As Integer) As Integer
        Try
            Return dd.Delete(Id)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Throw ex rethrows the same exception object, with its stack trace restarting at this method.
    ''' </summary>
    Public Overridable Sub AltergMaestra()
        Try
            dd.AltergMaestra()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    Public Function DownloadXml(XML As String) As String
        Return dd.DownloadXml(XML)
    End Function

    Public Overridable Function DesmarcarPoliza(Ids As List(Of String)) As Boolean
        Return dd.DesmarcarPoliza(Ids)
    End Function

    ''' <summary>
    ''' Only the exact, case-sensitive "FechaTimbrado" uses the stamping date, and only when ID &gt;
    ''' 0; otherwise that branch falls through to the final Return False. Any other non-empty value
    ''' uses FechaFacturacion, and null or empty returns False without saving.
    ''' </summary>
    Public Function CambiarTipoFecha(gMaestraInfo As CLS_gMaestraInfo, TipoFecha As String) As Boolean
        Try
            If String.Equals(TipoFecha, "FechaTimbrado") Then
                If gMaestraInfo.ID > 0 Then
                    ' FechaTimbrado goes through Convert.ToDateTime; a stamp on 15 March sets Mes
                    ' to "Marzo" and Año to that year. A conversion failure is reported through
                    ' the wrapped "Error al cambiar el periodo" message.
                    gMaestraInfo.Mes = GetStrMesFromDate(Convert.ToDateTime(gMaestraInfo.FechaTimbrado))
                    gMaestraInfo.Año = Convert.ToDateTime(gMaestraInfo.FechaTimbrado).Year
                    gMaestraDAL.Update(gMaestraInfo)
                    Return True
                End If
            ElseIf Not String.IsNullOrEmpty(TipoFecha) Then
                ' Unlike the stamping-date branch, this one updates without checking that the
                ' record has an ID.
                gMaestraInfo.Mes = GetStrMesFromDate(gMaestraInfo.FechaFacturacion)
                gMaestraInfo.Año = gMaestraInfo.FechaFacturacion.Year
                gMaestraDAL.Update(gMaestraInfo)
                Return True
            Else : Return False
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("Error al cambiar el periodo en contabilidad. {0}", ex.Message))
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Month is always 1 to 12, so one of the twelve cases always matches and the empty initial
    ''' value is never returned.
    ''' </summary>
    Private Function GetStrMesFromDate(DtFecha As Date) As String
        '   Se creó la función para actualización posterior en GMaestra
        Dim StrMes As String = String.Empty

        Select Case DtFecha.Month
            Case 1
                StrMes = "Enero"
            Case 2
                StrMes = "Febrero"
            Case 3
                StrMes = "Marzo"
            Case 4
                StrMes = "Abril"
            Case 5
                StrMes = "Mayo"
            Case 6
                StrMes = "Junio"
            Case 7
                StrMes = "Julio"
            Case 8
                StrMes = "Agosto"
            Case 9
                StrMes = "Septiembre"
            Case 10
                StrMes = "Octubre"
            Case 11
                StrMes = "Noviembre"
            Case 12
                StrMes = "Diciembre"
        End Select

        Return StrMes
    End Function

End Class
End Namespace
