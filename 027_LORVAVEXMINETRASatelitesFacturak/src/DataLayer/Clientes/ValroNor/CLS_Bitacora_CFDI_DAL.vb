' Reads and writes rows of the "BitacoraCFDI" book. Insert and Update turn an info object into an
' ordered list of column/value pairs and pass it to the shared Functions helpers. The read methods
' build SELECT text against the header table name and run it through SqlHelper. Every method uses
' ConnectionString, which the constructor fills from CONFIG when one is available. Every failure
' is rethrown as a new exception whose message wraps the original message in a resource format
' string.
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Clientes.ValroNor
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Namespace DataLayer.Clientes.ValroNor
    Public Class CLS_Bitacora_CFDI_DAL
        ''' <summary>
        ''' BookName is used both for the header table lookup and by the insert and update helpers,
        ''' so changing it moves all four operations to another book together.
        ''' </summary>
        Public Const BookName As String = "BitacoraCFDI"
        Dim objLib As New CLS_MAESTRA
        ''' <summary>
        ''' Field initializers run in declaration order, so objLib already exists here, and the
        ''' table name is resolved once for each new instance.
        ''' </summary>
        Public HeaderTableName As String = objLib.GetHeaderTableName(BookName)
        Public Property ConnectionString As String

        ''' <summary>
        ''' When CONFIG is Nothing or its system connection string is empty, ConnectionString stays
        ''' Nothing and has to be assigned by the caller before any read or write.
        ''' </summary>
        Public Sub New()
            If Not CONFIG Is Nothing Then
                If Not String.IsNullOrEmpty(CONFIG.SystemConnectionString) Then Me.ConnectionString = CONFIG.SystemConnectionString
            End If
        End Sub


        ''' <summary>
        ''' Builds one entry per column in a fixed order and returns the Integer that InsertinBook
        ''' gives back. No Id is sent, unlike Update.
        ''' </summary>
        Public Function Insert(Bitacora_CFDIInfo As CLS_Bitacora_CFDI_Info) As Integer
            Try

                If Not Bitacora_CFDIInfo Is Nothing Then
                    With Bitacora_CFDIInfo
                        Dim field_values As New List(Of CLS_FieldValues)

                        field_values.Add(New CLS_FieldValues(BitacoraCFDI_Field.Emisor, .Emisor, ModEnums.FieldType.NoApply))
                        field_values.Add(New CLS_FieldValues(BitacoraCFDI_Field.Receptor, .Receptor, ModEnums.FieldType.NoApply))
                        field_values.Add(New CLS_FieldValues(BitacoraCFDI_Field.Folio, .Folio, ModEnums.FieldType.NoApply))
                        field_values.Add(New CLS_FieldValues(BitacoraCFDI_Field.Serie, .Serie, ModEnums.FieldType.NoApply))
                        field_values.Add(New CLS_FieldValues(BitacoraCFDI_Field.UUID, .UUID, ModEnums.FieldType.NoApply))
                        ' FechaEnvio is tagged StringDate and the three flags that follow are
                        ' tagged StringBoolean. Every text column is tagged NoApply.
                        field_values.Add(New CLS_FieldValues(BitacoraCFDI_Field.FechaEnvio, .FechaEnvio, ModEnums.FieldType.StringDate))
                        field_values.Add(New CLS_FieldValues(BitacoraCFDI_Field.Recibido, .Recibido, ModEnums.FieldType.StringBoolean))
                        field_values.Add(New CLS_FieldValues(BitacoraCFDI_Field.Validado, .Validado, ModEnums.FieldType.StringBoolean))
                        field_values.Add(New CLS_FieldValues(BitacoraCFDI_Field.Enviado, .Enviado, ModEnums.FieldType.StringBoolean))
                        field_values.Add(New CLS_FieldValues(BitacoraCFDI_Field.RutaOrigen, .RutaOrigen, ModEnums.FieldType.NoApply))
                        field_values.Add(New CLS_FieldValues(BitacoraCFDI_Field.RutaDestino, .RutaDestino, ModEnums.FieldType.NoApply))
                        field_values.Add(New CLS_FieldValues(BitacoraCFDI_Field.Archivos, .Archivos, ModEnums.FieldType.NoApply))
                        field_values.Add(New CLS_FieldValues(BitacoraCFDI_Field.Comentario, .Comentario, ModEnums.FieldType.NoApply))

                        Return Functions.InsertinBook(BookName, field_values, Nothing, Me.ConnectionString)
                    End With
                Else
                    ' A Nothing argument raises Error00004 inside the Try, so the Catch below
                    ' wraps it a second time in Error00005.
                    Throw New System.Exception(My.Resources.Errores.Error00004)
                End If
            Catch ex As Exception
                ' The message goes to the console and then into a new exception that carries only
                ' the text, not the original exception.
                Dim message As String = String.Format(My.Resources.Errores.Error00005, ex.Message)
                System.Console.WriteLine(message)
                Throw New System.Exception(message)
            End Try
        End Function

        ''' <summary>
        ''' Builds the same column list as Insert and passes .Id separately to choose the row to
        ''' change. When a column is added or removed, keep this list and the one in Insert in step.
        ''' </summary>
        Public Function Update(Bitacora_CFDIInfo As CLS_Bitacora_CFDI_Info) As Integer
            Try

                If Not Bitacora_CFDIInfo Is Nothing Then
                    With Bitacora_CFDIInfo
                        Dim field_values As New List(Of CLS_FieldValues)

                        field_values.Add(New CLS_FieldValues(BitacoraCFDI_Field.Emisor, .Emisor, ModEnums.FieldType.NoApply))
                        field_values.Add(New CLS_FieldValues(BitacoraCFDI_Field.Receptor, .Receptor, ModEnums.FieldType.NoApply))
                        field_values.Add(New CLS_FieldValues(BitacoraCFDI_Field.Folio, .Folio, ModEnums.FieldType.NoApply))
                        field_values.Add(New CLS_FieldValues(BitacoraCFDI_Field.Serie, .Serie, ModEnums.FieldType.NoApply))
                        field_values.Add(New CLS_FieldValues(BitacoraCFDI_Field.UUID, .UUID, ModEnums.FieldType.NoApply))
                        field_values.Add(New CLS_FieldValues(BitacoraCFDI_Field.FechaEnvio, .FechaEnvio, ModEnums.FieldType.StringDate))
                        field_values.Add(New CLS_FieldValues(BitacoraCFDI_Field.Recibido, .Recibido, ModEnums.FieldType.StringBoolean))
                        field_values.Add(New CLS_FieldValues(BitacoraCFDI_Field.Validado, .Validado, ModEnums.FieldType.StringBoolean))
                        field_values.Add(New CLS_FieldValues(BitacoraCFDI_Field.Enviado, .Enviado, ModEnums.FieldType.StringBoolean))
                        field_values.Add(New CLS_FieldValues(BitacoraCFDI_Field.RutaOrigen, .RutaOrigen, ModEnums.FieldType.NoApply))
                        field_values.Add(New CLS_FieldValues(BitacoraCFDI_Field.RutaDestino, .RutaDestino, ModEnums.FieldType.NoApply))
                        field_values.Add(New CLS_FieldValues(BitacoraCFDI_Field.Archivos, .Archivos, ModEnums.FieldType.NoApply))
                        field_values.Add(New CLS_FieldValues(BitacoraCFDI_Field.Comentario, .Comentario, ModEnums.FieldType.NoApply))

                        Return Functions.UpdateinBook(BookName, field_values, Nothing, .Id, Me.ConnectionString)
                    End With
                Else
                    Throw New System.Exception(My.Resources.Errores.Error00004)
                End If
            Catch ex As Exception
                ' Update failures, including a Nothing argument, are reported through Error00006
                ' rather than Error00005.
                Dim message As String = String.Format(My.Resources.Errores.Error00006, ex.Message)
                System.Console.WriteLine(message)
                Throw New System.Exception(message)
            End Try
        End Function

        Public Function GetAll() As DataTable
            Try
                ' Returns every column of every row in the header table. Any failure is reported
                ' through Error00017.
                Dim strQuery As String = String.Format("SELECT * FROM {0}", HeaderTableName)
                Return SqlHelper.ExecuteDatatable(strQuery, Me.ConnectionString)
            Catch ex As Exception
                Throw New Exception(String.Format(My.Resources.Errores.Error00017, ex.Message))
            End Try
        End Function

        Public Function GetByDate(pDate As DateTime) As DataTable
            Try
                ' Year, month and day are joined with zero padding, so month 3 and day 5 give
                ' "-03-05". The time of day in pDate is ignored.
                Dim strDate As String = String.Format("{0:0000}-{1:00}-{2:00}", pDate.Year, pDate.Month, pDate.Day)
                Dim strValue As String = String.Format("'{0}%'", strDate)
                ' Style 120 renders FECHAENVIO as yyyy-mm-dd hh:mi:ss, and VARCHAR(10) keeps only
                ' the yyyy-mm-dd part. The pattern ending in % then matches every row sent on that
                ' calendar day, whatever the time. For month 3 and day 5 the pattern ends
                ' "-03-05%".
                Dim strQuery As String = String.Format("SELECT * FROM {0} WHERE CONVERT(VARCHAR(10), FECHAENVIO, 120) LIKE {1}", HeaderTableName, strValue)
                Return SqlHelper.ExecuteDatatable(strQuery, Me.ConnectionString)
            Catch ex As Exception
                ' This uses the same Error00005 format as Insert, so the message alone does not
                ' tell a failed lookup from a failed insert.
                Throw New Exception(String.Format(My.Resources.Errores.Error00005, ex.Message))
            End Try
        End Function

        Public Function GetByDateRange(pStartDate As DateTime, pEndDate As DateTime) As DataTable
            Try
                ' Only the year, month and day of each argument are kept, with zero padding, in
                ' the same form GetByDate uses.
                Dim strDateStart As String = String.Format("{0:0000}-{1:00}-{2:00}", pStartDate.Year, pStartDate.Month, pStartDate.Day)
                Dim strStartDate As String = String.Format("'{0}'", strDateStart)
                Dim strDateEnd As String = String.Format("{0:0000}-{1:00}-{2:00}", pEndDate.Year, pEndDate.Month, pEndDate.Day)
                Dim strEndDate As String = String.Format("'{0}'", strDateEnd)
                ' BETWEEN includes both bounds. When pStartDate falls after pEndDate, no row can
                ' match and an empty table comes back.
                Dim strQuery As String = String.Format("SELECT * FROM {0} WHERE FECHAENVIO BETWEEN {1} AND {2}", HeaderTableName, strStartDate, strEndDate)
                Return SqlHelper.ExecuteDatatable(strQuery, Me.ConnectionString)
            Catch ex As Exception
                ' This reuses the Error00006 format from Update.
                Throw New Exception(String.Format(My.Resources.Errores.Error00006, ex.Message))
            End Try
        End Function
    End Class
End Namespace
