' Persists changes to one operation record, located by its BookId and Id, by writing only selected
' columns through the inherited UpdateinBook. Each method builds a list of CLS_FieldValues
' entries, each a column name, a value and a field type, and passes that list to UpdateinBook.
' Boolean flags become the integers 1 or 0 before they are written. The caller decides which
' columns change by choosing a method, and no state is kept between calls. Exceptions from any
' method reach the caller.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects

Namespace DataLayer
Partial Public Class CLS_OperacionDAO
    Inherits CLS_BaseDataObject

#Region "<Metodos Public>"

    ''' <summary>
    ''' Writes only the UUID column. Unlike the other methods, it does not return UpdateinBook's
    ''' result directly: it returns the operation's Id when that result is above zero, and 0
    ''' otherwise. For example, Id 57 with a result of 1 returns 57, and a result of 0 returns 0.
    ''' </summary>
    Public Overridable Function UpdateUUID(OperacionInfo As CLS_OperacionInfo) As Integer
        Try


            Dim lngBookId = OperacionInfo.BookId
            Dim lstFieldValues As New List(Of CLS_FieldValues)()

            With OperacionInfo
                lstFieldValues.Add(New CLS_FieldValues("UUID", .UUID, FieldType.Str))
            End With

            Dim lngResult = UpdateinBook(lngBookId, lstFieldValues, Nothing, OperacionInfo.Id, ConnectionString)
            ' IIf evaluates both branches and returns Object, which is converted to Integer on
            ' return. Both branches are plain values, so evaluating both has no side effect.
            Return IIf(lngResult > 0, OperacionInfo.Id, 0)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Writes the whole generation state in one call: folio, invoice date, the comprobante book and
    ''' id, the flags, UUID and Version. If ConnString is empty or whitespace, the inherited
    ''' ConnectionString is used instead.
    ''' </summary>
    Public Function UpdateStatusGenerado(OperacionInfo As CLS_OperacionInfo, Optional ConnString As String = "") As Integer
        Try
            Dim lstFieldValues As New List(Of CLS_FieldValues)()
            lstFieldValues.Add(New CLS_FieldValues("FolioSerie", OperacionInfo.FolioSerie, FieldType.Str))
            lstFieldValues.Add(New CLS_FieldValues("FolioNumber", OperacionInfo.FolioNumber, FieldType.Str))
            lstFieldValues.Add(New CLS_FieldValues("InvoiceDate", OperacionInfo.InvoiceDate, FieldType.Dte))
            lstFieldValues.Add(New CLS_FieldValues("ComprobanteBookId", OperacionInfo.CfdBookId, FieldType.Int))
            lstFieldValues.Add(New CLS_FieldValues("ComprobanteId", OperacionInfo.CfdId, FieldType.Int))
            ' Flags are stored as integers, so True becomes 1 and False becomes 0. The same
            ' conversion is used for every flag below.
            lstFieldValues.Add(New CLS_FieldValues("IsGenerated", IIf(OperacionInfo.IsGenerated, 1, 0), FieldType.Int))
            lstFieldValues.Add(New CLS_FieldValues("UUID", OperacionInfo.UUID, FieldType.Str))
            ' FechaTimbrado is added only when it is later than 1 Jan 1950. An unset Date such as
            ' 1/1/0001 is skipped, so the stored column keeps its current value instead of being
            ' overwritten.
            If OperacionInfo.FechaTimbrado > #1/1/1950# Then
                lstFieldValues.Add(New CLS_FieldValues("FechaTimbrado", OperacionInfo.FechaTimbrado, FieldType.Dte))
            End If
            lstFieldValues.Add(New CLS_FieldValues("IsProgramado", IIf(OperacionInfo.IsProgramado, 1, 0), FieldType.Int))
            lstFieldValues.Add(New CLS_FieldValues("IsPaid", IIf(OperacionInfo.IsPaid, 1, 0), FieldType.Int))
            lstFieldValues.Add(New CLS_FieldValues("IsCancelled", IIf(OperacionInfo.IsCancelled, 1, 0), FieldType.Int))
            lstFieldValues.Add(New CLS_FieldValues("IsCancelledonSAT", IIf(OperacionInfo.IsCancelledonSAT, 1, 0), FieldType.Int))
            lstFieldValues.Add(New CLS_FieldValues("Version", OperacionInfo.Version, FieldType.Str))

            Return UpdateinBook(OperacionInfo.BookId, lstFieldValues, Nothing, OperacionInfo.Id, IIf(Not String.IsNullOrWhiteSpace(ConnString), ConnString, ConnectionString))
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' This overload writes the same columns as the one above except Version. It passes the
    ''' caller's transaction object to UpdateinBook instead of a connection string.
    ''' </summary>
    Public Function UpdateStatusGenerado(OperacionInfo As CLS_OperacionInfo, ByVal Transaction As LORVAVEX.EVRERA.DataAccess.CLS_SqlCommandWithTransaction) As Integer
        Try
            Dim lstFieldValues As New List(Of CLS_FieldValues)()
            lstFieldValues.Add(New CLS_FieldValues("FolioSerie", OperacionInfo.FolioSerie, FieldType.Str))
            lstFieldValues.Add(New CLS_FieldValues("FolioNumber", OperacionInfo.FolioNumber, FieldType.Str))
            lstFieldValues.Add(New CLS_FieldValues("InvoiceDate", OperacionInfo.InvoiceDate, FieldType.Dte))
            lstFieldValues.Add(New CLS_FieldValues("ComprobanteBookId", OperacionInfo.CfdBookId, FieldType.Int))
            lstFieldValues.Add(New CLS_FieldValues("ComprobanteId", OperacionInfo.CfdId, FieldType.Int))
            lstFieldValues.Add(New CLS_FieldValues("IsGenerated", IIf(OperacionInfo.IsGenerated, 1, 0), FieldType.Int))
            lstFieldValues.Add(New CLS_FieldValues("UUID", OperacionInfo.UUID, FieldType.Str))
            ' Applies the same 1950 cutoff as the other overload, so an unset stamping date is
            ' never written.
            If OperacionInfo.FechaTimbrado > #1/1/1950# Then
                lstFieldValues.Add(New CLS_FieldValues("FechaTimbrado", OperacionInfo.FechaTimbrado, FieldType.Dte))
            End If
            lstFieldValues.Add(New CLS_FieldValues("IsProgramado", IIf(OperacionInfo.IsProgramado, 1, 0), FieldType.Int))
            lstFieldValues.Add(New CLS_FieldValues("IsPaid", IIf(OperacionInfo.IsPaid, 1, 0), FieldType.Int))
            lstFieldValues.Add(New CLS_FieldValues("IsCancelled", IIf(OperacionInfo.IsCancelled, 1, 0), FieldType.Int))
            lstFieldValues.Add(New CLS_FieldValues("IsCancelledonSAT", IIf(OperacionInfo.IsCancelledonSAT, 1, 0), FieldType.Int))

            Return UpdateinBook(OperacionInfo.BookId, lstFieldValues, Nothing, OperacionInfo.Id, Transaction)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Writes the local cancellation flag and its date. It calls the UpdateinBook overload that
    ''' takes no connection argument.
    ''' </summary>
    Public Function UpdateStatusCancelado(OperacionInfo As CLS_OperacionInfo) As Integer
        Try
            Dim lstFieldValues As New List(Of CLS_FieldValues)()

            lstFieldValues.Add(New CLS_FieldValues("IsCancelled", IIf(OperacionInfo.IsCancelled, 1, 0), FieldType.Int))
            lstFieldValues.Add(New CLS_FieldValues("CancelledOn", OperacionInfo.CancelledOn, FieldType.Dte))

            Return UpdateinBook(OperacionInfo.BookId, lstFieldValues, Nothing, OperacionInfo.Id)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Writes only the SAT cancellation flag and its date. The local IsCancelled and CancelledOn
    ''' columns are left unchanged.
    ''' </summary>
    Public Function UpdateStatusCanceladoOnSATCFDI(OperacionInfo As CLS_OperacionInfo) As Integer
        Try
            Dim lstFieldValues As New List(Of CLS_FieldValues)()

            lstFieldValues.Add(New CLS_FieldValues("IsCancelledonSAT", IIf(OperacionInfo.IsCancelledonSAT, 1, 0), FieldType.Int))
            lstFieldValues.Add(New CLS_FieldValues("CancelledOnSAT", OperacionInfo.CancelledOnSAT, FieldType.Dte))

            Return UpdateinBook(OperacionInfo.BookId, lstFieldValues, Nothing, OperacionInfo.Id)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Marks the record cancelled both locally and on SAT, in one update.
    ''' </summary>
    Public Function UpdateStatusCanceladoCFDI(OperacionInfo As CLS_OperacionInfo) As Integer
        Try
            ' A missing object, or an Id or BookId of zero or less, is rejected before any write.
            ' This exception is caught by the method's own Catch and rethrown with the method-name
            ' prefix.
            If OperacionInfo Is Nothing OrElse OperacionInfo.Id <= 0 OrElse OperacionInfo.BookId <= 0 Then
                Throw New Exception("No se recibieron los parámetros correctos, no es posible cancelar en la base de datos.")
            End If

            Dim lstFieldValues As New List(Of CLS_FieldValues)()

            ' Both local columns are filled from the SAT fields: IsCancelled copies
            ' IsCancelledonSAT, and CancelledOn copies CancelledOnSAT. The IsCancelled and
            ' CancelledOn properties of the object are not read here.
            lstFieldValues.Add(New CLS_FieldValues("IsCancelled", IIf(OperacionInfo.IsCancelledonSAT, 1, 0), FieldType.Int))
            lstFieldValues.Add(New CLS_FieldValues("CancelledOn", OperacionInfo.CancelledOnSAT, FieldType.Dte))

            lstFieldValues.Add(New CLS_FieldValues("IsCancelledonSAT", IIf(OperacionInfo.IsCancelledonSAT, 1, 0), FieldType.Int))
            lstFieldValues.Add(New CLS_FieldValues("CancelledOnSAT", OperacionInfo.CancelledOnSAT, FieldType.Dte))

            Return UpdateinBook(OperacionInfo.BookId, lstFieldValues, Nothing, OperacionInfo.Id)
        Catch ex As Exception
            ' Callers receive a plain Exception whose message starts with the method name, for
            ' example "UpdateStatusCanceladoCFDI: No se recibieron los parámetros correctos, ...".
            Throw New Exception(String.Format("UpdateStatusCanceladoCFDI: {0}", ex.Message))
        End Try
    End Function

#Region "<ImportClient>"

    ''' <summary>
    ''' Writes the payment state: IsProgramado, IsPaid and PaidOn, together in one update.
    ''' </summary>
    Public Function UpdateStatusPagado(OperacionInfo As CLS_OperacionInfo) As Integer
        Try
            Dim lstFieldValues As New List(Of CLS_FieldValues)()

            lstFieldValues.Add(New CLS_FieldValues("IsProgramado", IIf(OperacionInfo.IsProgramado, 1, 0), FieldType.Int))
            lstFieldValues.Add(New CLS_FieldValues("IsPaid", IIf(OperacionInfo.IsPaid, 1, 0), FieldType.Int))
            lstFieldValues.Add(New CLS_FieldValues("PaidOn", OperacionInfo.PaidOn, FieldType.Dte))

            Return UpdateinBook(OperacionInfo.BookId, lstFieldValues, Nothing, OperacionInfo.Id)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

#End Region

#End Region

#Region "<Metodos de Historicos de Cobranza / Pólizas de Contabilidad>"
    ''' <summary>
    ''' Writes exactly one folio column per call, chosen by EsCancelacion. False writes
    ''' cxcFolioPoliza and True writes cxcFolioPolizaCanc, so recording a cancellation leaves the
    ''' original folio column as it was.
    ''' </summary>
    Public Function UpdateFolioPolizaCXC(OperacionInfo As CLS_OperacionInfo, EsCancelacion As Boolean) As Integer
        Try
            Dim result As Integer
            Dim lstFieldValues As New List(Of CLS_FieldValues)()

            If Not EsCancelacion Then
                lstFieldValues.Add(New CLS_FieldValues("cxcFolioPoliza", OperacionInfo.cxcFolioPoliza, FieldType.Str))
            Else
                lstFieldValues.Add(New CLS_FieldValues("cxcFolioPolizaCanc", OperacionInfo.cxcFolioPolizaCanc, FieldType.Str))
            End If

            result = UpdateinBook(OperacionInfo.BookId, lstFieldValues, Nothing, OperacionInfo.Id)
            Return result
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Writes only the PDFFile column, taken from the object's PDFFile string.
    ''' </summary>
    Public Function UpdatePDFFile(OperacionInfo As CLS_OperacionInfo) As Integer
        Try
            Dim lstFieldValues As New List(Of CLS_FieldValues)()

            lstFieldValues.Add(New CLS_FieldValues("PDFFile", OperacionInfo.PDFFile, FieldType.Str))

            Return UpdateinBook(OperacionInfo.BookId, lstFieldValues, Nothing, OperacionInfo.Id)
        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region

End Class
End Namespace
