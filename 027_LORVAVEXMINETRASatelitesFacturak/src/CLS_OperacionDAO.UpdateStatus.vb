' Each method writes a chosen set of columns of one record, found by its BookId and Id, through
' UpdateinBook. It does this by building a list of CLS_FieldValues, each holding a column name, a
' value as text and a field type. Booleans go as the text "1" or "0", and most dates go as CStr of
' the value. UpdateStatusGenerado hands over a transaction and UpdateUUID hands over
' ConnectionString; the other methods use the overload that takes neither. Columns not in the list
' are not sent, so each method changes only its own fields.
Option Strict On
Option Explicit On


Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.EVRERA.DataAccess

Partial Public Class CLS_OperacionDAO
    Inherits CLS_BaseDataObject

#Region "CRUD"

#Region "UPDATE"


    ''' <summary>
    ''' Writes only the UUID column and reports success as the record Id rather than as the raw
    ''' UpdateinBook result.
    ''' </summary>
    Public Overridable Function UpdateUUID(ByVal OperacionInfo As CLS_OperacionInfo) As Integer
        Try
            Dim BookId As Integer = OperacionInfo.BookId
            Dim fieldsvalues As New List(Of CLS_FieldValues)
            With OperacionInfo
                fieldsvalues.Add(New CLS_FieldValues("UUID", .UUID, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String))

            End With
            ' IIf returns Object, so CInt is needed under Option Strict. For example, with Id 57,
            ' a result of 1 returns 57 and a result of 0 returns 0, so callers can test the return
            ' for non-zero.
            Return CInt(IIf(LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookId, fieldsvalues, Nothing, OperacionInfo.Id, ConnectionString) > 0, OperacionInfo.Id, 0))

        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Writes the folio, dates, CFD flags, UUID and all status flags in one call, using the
    ''' caller's transaction. This lets the update commit or roll back together with the caller's
    ''' other work.
    ''' </summary>
    Public Function UpdateStatusGenerado(ByVal OperacionInfo As CLS_OperacionInfo, ByVal Transaction As CLS_SqlCommandWithTransaction) As Integer
        Dim result As Integer
        Try

            Dim fieldsvalues As New List(Of CLS_FieldValues)

            fieldsvalues.Add(New CLS_FieldValues("FolioFiscal", OperacionInfo.FolioSerie, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String))
            fieldsvalues.Add(New CLS_FieldValues("FolioFiscal_No", OperacionInfo.FolioNumber, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String))
            ' CStr of a Date formats it with the current culture settings, and that text is what
            ' UpdateinBook receives.
            fieldsvalues.Add(New CLS_FieldValues("Fecha_Doc", CStr(OperacionInfo.InvoiceDate), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Date))
            fieldsvalues.Add(New CLS_FieldValues("CFD", CStr(OperacionInfo.CfdBookId), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Boolean))
            fieldsvalues.Add(New CLS_FieldValues("CFDI", CStr(OperacionInfo.CfdId), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Boolean))
            ' Boolean flags are sent as the strings "1" and "0" with CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Boolean, for
            ' example IsGenerated = True gives "1".
            fieldsvalues.Add(New CLS_FieldValues("Generada", CStr(IIf(OperacionInfo.IsGenerated, 1, 0)), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Boolean))
            fieldsvalues.Add(New CLS_FieldValues("UUID", OperacionInfo.UUID, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String))
            ' Fecha_Timbrado is added only for dates after 1 January 1950. A default DateTime (1
            ' January 0001) is skipped, so an unset stamp date leaves the stored value as it is.
            If OperacionInfo.FechaTimbrado > New DateTime(1950, 1, 1) Then
                fieldsvalues.Add(New CLS_FieldValues("Fecha_Timbrado", CStr(OperacionInfo.FechaTimbrado), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Date))
            End If

            ' Programado, Pagado and Cancelado are written here too, so whatever those flags hold
            ' on OperacionInfo at this point overwrites the stored values.
            fieldsvalues.Add(New CLS_FieldValues("Programado", CStr(IIf(OperacionInfo.IsProgramado, 1, 0)), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Boolean))
            fieldsvalues.Add(New CLS_FieldValues("Pagado", CStr(IIf(OperacionInfo.IsPaid, 1, 0)), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Boolean))
            fieldsvalues.Add(New CLS_FieldValues("Cancelado", CStr(IIf(OperacionInfo.IsCancelled, 1, 0)), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Boolean))
            fieldsvalues.Add(New CLS_FieldValues("CanceladoSAT", CStr(IIf(OperacionInfo.IsCancelledonSAT, 1, 0)), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Boolean))


            ' The count-like result from UpdateinBook is returned unchanged, unlike UpdateUUID,
            ' which maps it to the Id.
            result = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(OperacionInfo.BookId, fieldsvalues, Nothing, OperacionInfo.Id, Transaction)
            Return result
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' The form its callers use: outside a transaction they pass an empty text.
    ''' </summary>
    Public Function UpdateStatusGenerado(ByVal OperacionInfo As CLS_OperacionInfo, ByVal Transaction As String) As Integer
        ' The text argument is never read. The CType to CLS_SqlCommandWithTransaction makes the
        ' call resolve to the transaction overload instead of calling this one again.
        Return UpdateStatusGenerado(OperacionInfo, CType(Nothing, CLS_SqlCommandWithTransaction))
    End Function

    ''' <summary>
    ''' Sets the local cancellation flag and its date, leaving the CanceladoSAT columns untouched.
    ''' </summary>
    Public Function UpdateStatusCancelado(ByVal OperacionInfo As CLS_OperacionInfo) As Integer
        Try
            Dim result As Integer
            Dim fieldsvalues As New List(Of CLS_FieldValues)

            fieldsvalues.Add(New CLS_FieldValues("Cancelado", CStr(IIf(OperacionInfo.IsCancelled, 1, 0)), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Boolean))
            ' CancelledOn is passed as it is, without the CStr conversion that the Generado method
            ' applies to its dates.
            fieldsvalues.Add(New CLS_FieldValues("Cancelado_On", OperacionInfo.CancelledOn, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Date))
            result = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(OperacionInfo.BookId, fieldsvalues, Nothing, OperacionInfo.Id)

            Return result
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Sets only the SAT cancellation flag and date, leaving the local Cancelado columns untouched.
    ''' </summary>
    Public Function UpdateStatusCanceladoOnSATCFDI(ByVal OperacionInfo As CLS_OperacionInfo) As Integer
        Try
            Dim result As Integer
            Dim fieldsvalues As New List(Of CLS_FieldValues)

            fieldsvalues.Add(New CLS_FieldValues("CanceladoSAT", CStr(IIf(OperacionInfo.IsCancelledonSAT, 1, 0)), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Boolean))
            fieldsvalues.Add(New CLS_FieldValues("CanceladoSAT_On", OperacionInfo.CancelledOnSAT, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Date))
            result = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(OperacionInfo.BookId, fieldsvalues, Nothing, OperacionInfo.Id)

            Return result
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Marks both the local and the SAT cancellation from the SAT values alone. It is the only
    ''' method here that checks its input first.
    ''' </summary>
    Public Function UpdateStatusCanceladoCFDI(ByVal OperacionInfo As CLS_OperacionInfo) As Integer
        Try
            ' This exception is caught by the Catch below and wrapped, so the caller sees
            ' "Error::UpdateStatusCanceladoCFDI->Información Incompleta". A null OperacionInfo, or
            ' an Id or BookId of zero or less, never reaches UpdateinBook.
            If OperacionInfo Is Nothing OrElse OperacionInfo.Id <= 0 OrElse OperacionInfo.BookId <= 0 Then

                Throw New Exception("Información Incompleta")
            End If
            Dim result As Integer
            Dim fieldsvalues As New List(Of CLS_FieldValues)

            ' Cancelado is taken from IsCancelledonSAT and Cancelado_On from CancelledOnSAT, so
            ' IsCancelled and CancelledOn are not read by this method.
            fieldsvalues.Add(New CLS_FieldValues("Cancelado", CStr(IIf(OperacionInfo.IsCancelledonSAT, 1, 0)), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Boolean))
            fieldsvalues.Add(New CLS_FieldValues("Cancelado_On", OperacionInfo.CancelledOnSAT, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Date))
            fieldsvalues.Add(New CLS_FieldValues("CanceladoSAT", CStr(IIf(OperacionInfo.IsCancelledonSAT, 1, 0)), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Boolean))
            fieldsvalues.Add(New CLS_FieldValues("CanceladoSAT_On", OperacionInfo.CancelledOnSAT, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Date))
            result = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(OperacionInfo.BookId, fieldsvalues, Nothing, OperacionInfo.Id)

            Return result
        Catch ex As Exception
            ' Any failure, including one from UpdateinBook, is rethrown with only its message kept
            ' under this prefix; the inner exception is not attached.
            Throw New Exception($"Error::UpdateStatusCanceladoCFDI->{ex.Message}")
        End Try
    End Function
    ''' <summary>
    ''' Writes the scheduled and paid flags together with the payment date.
    ''' </summary>
    Public Function UpdateStatusPagado(ByVal OperacionInfo As CLS_OperacionInfo) As Integer
        Try
            Dim result As Integer
            Dim fieldsvalues As New List(Of CLS_FieldValues)

            fieldsvalues.Add(New CLS_FieldValues("Programado", CStr(IIf(OperacionInfo.IsProgramado, 1, 0)), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Boolean))
            fieldsvalues.Add(New CLS_FieldValues("Pagado", CStr(IIf(OperacionInfo.IsPaid, 1, 0)), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Boolean))
            ' The payment date is stored in the POA column as CStr of PaidOn.
            fieldsvalues.Add(New CLS_FieldValues("POA", CStr(OperacionInfo.PaidOn), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Date))
            result = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(OperacionInfo.BookId, fieldsvalues, Nothing, OperacionInfo.Id)

            Return result
        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' Exactly one folio column is written per call, depending on EsCancelacion. False writes
    ''' PolizaCxC_Folio from cxcFolioPoliza, and True writes PolCxCCanc_Folio from
    ''' cxcFolioPolizaCanc, so a cancellation never overwrites the original folio.
    ''' </summary>
    Public Function UpdateFolioPolizaCXC(ByVal OperacionInfo As CLS_OperacionInfo, ByVal EsCancelacion As Boolean) As Integer
        Try
            Dim result As Integer
            Dim fieldsvalues As New List(Of CLS_FieldValues)
            If EsCancelacion = False Then
                fieldsvalues.Add(New CLS_FieldValues("PolizaCxC_Folio", OperacionInfo.cxcFolioPoliza, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String))
            Else
                fieldsvalues.Add(New CLS_FieldValues("PolCxCCanc_Folio", OperacionInfo.cxcFolioPolizaCanc, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String))
            End If


            result = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(OperacionInfo.BookId, fieldsvalues, Nothing, OperacionInfo.Id)

            Return result
        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' Stores the value of PDFFile as text in PDF_Comprobante. No other column of the record is
    ''' changed.
    ''' </summary>
    Public Function UpdatePDFFile(ByVal OperacionInfo As CLS_OperacionInfo) As Integer
        Try
            Dim result As Integer
            Dim fieldsvalues As New List(Of CLS_FieldValues)

            fieldsvalues.Add(New CLS_FieldValues("PDF_Comprobante", OperacionInfo.PDFFile, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String))
            result = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(OperacionInfo.BookId, fieldsvalues, Nothing, OperacionInfo.Id)

            Return result
        Catch ex As Exception
            Throw ex
        End Try
    End Function


#End Region



#End Region

#Region "TOOLS"


#End Region

End Class
