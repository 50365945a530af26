' Reads and writes Files_Info rows through SqlClient, opening a new connection from the global
' connection string on every call. Insert and Update pass the text fields and the date as
' parameters, while the flags and numeric keys are written into the SQL text. GetFileInfoByName
' maps the first row with a matching name into a CLS_FileInfo, or returns Nothing. CLS_FileInfoBAL
' uses that result to choose between Insert and Update. GetFilesToProcesses returns the
' unprocessed rows in key order.
Imports System.Data.SqlClient

Public Class CLS_FileInfoDAO
    ' Methods
    Public Function Insert(ByVal FilesInfo As CLS_FileInfo) As Integer
        ' Returns the new identity and also stores it in FilesInfo.ID, so the caller's object can
        ' be updated by key afterwards.
        Try
            ' IsProcessed and IsError become the literals 1 or 0, and the two foreign keys are
            ' formatted as numbers. The folio serie and folio number columns are not part of this
            ' insert.
            Dim query As String = "INSERT INTO Files_Info (fil_file_name, fil_encabezado, fil_detalle, fil_file_cce, " _
                                 & "fil_is_processed, fil_fk_operation_id, fil_fk_comprobante_id, fil_is_error, fil_fecha) VALUES" _
                                 & String.Format(" (@FileName, @FileEncabezado, @FileDetalle, @FileCCE, {0}, {1}, {2}, {3}, @Fecha) ",
                                                 IIf(FilesInfo.IsProcessed, 1, 0),
                                                 FilesInfo.OperationID,
                                                 FilesInfo.ComprobanteID,
                                                 IIf(FilesInfo.IsError, 1, 0))

            ' The second statement in the batch returns @@Identity, which ExecuteScalar reads as
            ' the first column of the first row. CInt then converts it to Integer.
            query += "; SELECT @@Identity"

            Using connection As New SqlConnection(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)
                Using command As New SqlCommand(query, connection)
                    ' Nothing is replaced with an empty string so that each parameter always
                    ' carries a value.
                    command.Parameters.AddWithValue("@FileName", If(FilesInfo.FileName, String.Empty))
                    command.Parameters.AddWithValue("@FileEncabezado", If(FilesInfo.FileEncabezado, String.Empty))
                    command.Parameters.AddWithValue("@FileDetalle", If(FilesInfo.FileDetalle, String.Empty))
                    command.Parameters.AddWithValue("@FileCCE", If(FilesInfo.FileCCE, String.Empty))
                    ' The date is sent as "yyyy-MM-dd" text, so any time of day is dropped.
                    command.Parameters.AddWithValue("@Fecha", Format(FilesInfo.Fecha, "yyyy-MM-dd"))
                    connection.Open()
                    Dim newID As Integer = CInt(command.ExecuteScalar())
                    FilesInfo.ID = newID
                    connection.Close()
                    Return newID
                End Using
            End Using

        Catch ex As Exception
            ' Only the message survives, prefixed with "CLS_FileInfo->Insert:". The original
            ' exception type and stack trace are not kept.
            Throw New Exception("CLS_FileInfo->Insert:" & ex.Message)
        End Try
    End Function
    Public Function Update(ByVal FileInfo As CLS_FileInfo) As Integer
        ' Rewrites every column, including folio serie and folio number, of the row whose fil_pkid
        ' equals FileInfo.ID. If no row has that ID, nothing changes and 0 is returned.
        Try
            Dim query As String = "UPDATE Files_Info"
            query += " SET fil_file_name = @FileName"
            query += ", fil_encabezado = @FileEncabezado"
            query += ", fil_detalle = @FileDetalle"
            query += ", fil_file_cce = @FileCCE"
            query += ", fil_is_processed = " & IIf(FileInfo.IsProcessed, 1, 0) & ""
            query += ", fil_fk_operation_id = " & FileInfo.OperationID.ToString & ""
            query += ", fil_fk_comprobante_id = " & FileInfo.ComprobanteID.ToString & ""
            query += ", fil_is_error = " & IIf(FileInfo.IsError, 1, 0) & ""
            query += ", fil_fecha = @Fecha"
            query += ", fil_folio_serie = @FolioSerie"
            query += ", fil_folio_number = " & FileInfo.FolioNumber.ToString & ""
            query += ""
            query += ""
            query += ""
            query += ""
            ' The key is appended as plain text, so FileInfo.ID must already hold the stored row's
            ' ID, as set by Insert or by CLS_FileInfoBAL.Exists.
            query += " WHERE Fil_pkid = " & FileInfo.ID.ToString & ""

            Using connection As New SqlConnection(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)
                Using command As New SqlCommand(query, connection)
                    command.Parameters.AddWithValue("@FileName", If(FileInfo.FileName, String.Empty))
                    command.Parameters.AddWithValue("@FileEncabezado", If(FileInfo.FileEncabezado, String.Empty))
                    command.Parameters.AddWithValue("@FileDetalle", If(FileInfo.FileDetalle, String.Empty))
                    command.Parameters.AddWithValue("@FileCCE", If(FileInfo.FileCCE, String.Empty))
                    command.Parameters.AddWithValue("@Fecha", Format(FileInfo.Fecha, "yyyy-MM-dd"))
                    command.Parameters.AddWithValue("@FolioSerie", If(FileInfo.FolioSerie, String.Empty))
                    connection.Open()
                    ' ExecuteNonQuery returns the number of affected rows, not an ID, despite the
                    ' variable name.
                    Dim newID As Integer = command.ExecuteNonQuery()
                    connection.Close()

                    Return newID
                End Using
            End Using

        Catch ex As Exception
            Throw New Exception("CLS_FileInfo->Update:" & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Changes only the processed and error flags for one ID. There is no Try here, so database
    ''' errors reach the caller unwrapped. The result is the affected-row count, assigned to the
    ''' function name.
    ''' </summary>
    Public Function UpdateStatusProcessed(ByVal FileInfo As CLS_FileInfo) As Integer
        Dim query As String = "UPDATE Files_Info SET " &
                              "fil_is_processed = " & IIf(FileInfo.IsProcessed, 1, 0) & ", " &
                              "fil_is_error = " & IIf(FileInfo.IsError, 1, 0) & " " &
                              "WHERE fil_pkid = " & FileInfo.ID & ""

        Using cnx As New SqlConnection(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)
            Using command As New SqlCommand(query, cnx)
                cnx.Open()
                UpdateStatusProcessed = command.ExecuteNonQuery()
                cnx.Close()
            End Using
        End Using

    End Function

    Public Function GetFileInfoByName(ByVal FileName As String) As CLS_FileInfo
        Dim table As New DataTable
        Dim query As String = "SELECT * FROM Files_Info WHERE fil_file_name = @FileName"
        Using cnx As New SqlConnection(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)
            Using command As New SqlCommand(query, cnx)
                ' Trim is called on the argument, so FileName must not be Nothing. The stored name
                ' is compared against the trimmed value.
                command.Parameters.AddWithValue("@FileName", FileName.Trim)
                Using adapter As New SqlDataAdapter(command)
                    cnx.Open()
                    adapter.Fill(table)
                    cnx.Close()
                End Using
            End Using
        End Using

        ' The table is always created above, so only the row count decides the result. If several
        ' rows share the name, only the first one is mapped.
        If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
            Dim FileInfo = New CLS_FileInfo
            With FileInfo
                ' Numeric and flag columns that are DBNull keep the new object's defaults. Text
                ' columns go through ToString, so DBNull becomes an empty string.
                If Not IsDBNull(table.Rows(0).Item("Fil_pkid")) Then .ID = CType(table.Rows(0).Item("Fil_pkid"), Integer)
                .FileName = table.Rows(0).Item("fil_file_name").ToString.Trim()
                .FileEncabezado = table.Rows(0).Item("fil_encabezado").ToString.Trim()
                .FileDetalle = table.Rows(0).Item("fil_detalle").ToString.Trim()
                .FileCCE = table.Rows(0).Item("fil_file_cce").ToString.Trim()
                If Not IsDBNull(table.Rows(0).Item("fil_is_processed")) Then _
                    .IsProcessed = CType(table.Rows(0).Item("fil_is_processed"), Boolean)
                If Not IsDBNull(table.Rows(0).Item("fil_fk_operation_id")) Then _
                    .OperationID = CType(table.Rows(0).Item("fil_fk_operation_id"), Integer)
                If Not IsDBNull(table.Rows(0).Item("fil_fk_comprobante_id")) Then _
                    .ComprobanteID = CType(table.Rows(0).Item("fil_fk_comprobante_id"), Integer)
                If Not IsDBNull(table.Rows(0).Item("fil_folio_number")) Then _
                    .FolioNumber = CType(table.Rows(0).Item("fil_folio_number"), Integer)
                .FolioSerie = table.Rows(0).Item("fil_folio_serie").ToString.Trim()
                ' Unlike fil_is_processed, this column has no DBNull check, so a null value makes
                ' CBool throw.
                .IsError = CBool(table.Rows(0).Item("fil_is_error"))
            End With

            Return FileInfo
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Returns every column of the rows with fil_is_processed = 0, lowest fil_pkid first. The table
    ''' is empty when nothing is pending.
    ''' </summary>
    Public Function GetFilesToProcesses() As DataTable
        Dim table As New DataTable
        Dim query As String = "SELECT *" _
                            & " FROM Files_Info WHERE fil_is_processed = 0" _
                            & " ORDER BY fil_pkid "
        Using cnx As New SqlConnection(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)
            Using command As New SqlCommand(query, cnx)
                Using adapter As New SqlDataAdapter(command)
                    cnx.Open()
                    adapter.Fill(table)
                    cnx.Close()
                End Using
            End Using
        End Using

        Return table
    End Function
End Class
