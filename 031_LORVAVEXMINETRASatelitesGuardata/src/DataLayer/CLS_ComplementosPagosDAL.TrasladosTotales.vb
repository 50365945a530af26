' Builds column name and value lists from payment complement entities and passes them to
' InsertinBook and UpdateinBook, which write rows into named books. Each public operation comes in
' two overloads. One uses the ConnectionString member and the other takes a connection string from
' the caller. The two overloads of a pair build identical field lists, so a column added to one
' must be added to the other. Update6 writes tax transfer rows to m_BookName6, Insert7 and Update7
' write payment totals, and UpdatePagoGen marks a payment row in m_BookName2 as generated and
' links it to a voucher. No method keeps state between calls; each returns the integer from the
' book call and rethrows any exception to its caller.
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer

Namespace Global.LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer
    Partial Public Class CLS_ComplementosPagosDAL
        Inherits Facturak.CLS_BaseDataObject

        ' Constants
        ''' <summary>
        ''' Only the flagged call of the first Insert7 overload uses this book. The other Insert7
        ''' overload and both Update7 overloads always target m_BookName7.
        ''' </summary>
        Private Const m_BookNameR7 As String = "RecepcionPagosTotales"

        ''' <summary>
        ''' Builds the field list for an existing tax transfer and updates the row keyed by
        ''' Traslado.Id in m_BookName6 over ConnectionString. NUM_DOC is filled from the same Id, so
        ''' the row key and the NUM_DOC column always carry one value.
        ''' </summary>
        Public Function Update6(ByVal Traslado As CLS_Traslado) As Integer
            Try
                Dim ClsTrasladoValues As New List(Of CLS_FieldValues)
                With Traslado
                    ' The type tags must match the columns. NUM_DOC and Base are sent as STRING,
                    ' while the five tax columns between them are sent as BIGINT. If an entity
                    ' property changes type, its tag here and in the twin overload must change
                    ' with it.
                    ClsTrasladoValues.Add(New CLS_FieldValues("NUM_DOC", .Id, FieldType.STRING))
                    ClsTrasladoValues.Add(New CLS_FieldValues("Impuesto", .Impuesto, FieldType.BIGINT))
                    ClsTrasladoValues.Add(New CLS_FieldValues("TipoFactor", .TipoFactor, FieldType.BIGINT))
                    ClsTrasladoValues.Add(New CLS_FieldValues("TasaOCuota", .TasaOCuota, FieldType.BIGINT))
                    ClsTrasladoValues.Add(New CLS_FieldValues("Importe", .Importe, FieldType.BIGINT))
                    ClsTrasladoValues.Add(New CLS_FieldValues("Traslado", .Traslado, FieldType.BIGINT))
                    ClsTrasladoValues.Add(New CLS_FieldValues("Base", .Base, FieldType.STRING))
                End With

                ' The value UpdateinBook returns is passed back unchanged; unlike UpdatePagoGen,
                ' no clamping to zero is applied.
                Return UpdateinBook(m_BookName6, ClsTrasladoValues, Nothing, Traslado.Id, ConnectionString)

            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Uses the same field list and book as the first Update6. Only the connection differs: it
        ''' comes from ConexionDataBase instead of ConnectionString, so a caller can point the
        ''' update at another database.
        ''' </summary>
        Public Function Update6(ByVal Traslado As CLS_Traslado, ByVal ConexionDataBase As String) As Integer
            Try
                Dim ClsTrasladoValues As New List(Of CLS_FieldValues)
                With Traslado
                    ClsTrasladoValues.Add(New CLS_FieldValues("NUM_DOC", .Id, FieldType.STRING))
                    ClsTrasladoValues.Add(New CLS_FieldValues("Impuesto", .Impuesto, FieldType.BIGINT))
                    ClsTrasladoValues.Add(New CLS_FieldValues("TipoFactor", .TipoFactor, FieldType.BIGINT))
                    ClsTrasladoValues.Add(New CLS_FieldValues("TasaOCuota", .TasaOCuota, FieldType.BIGINT))
                    ClsTrasladoValues.Add(New CLS_FieldValues("Importe", .Importe, FieldType.BIGINT))
                    ClsTrasladoValues.Add(New CLS_FieldValues("Traslado", .Traslado, FieldType.BIGINT))
                    ClsTrasladoValues.Add(New CLS_FieldValues("Base", .Base, FieldType.STRING))
                End With

                ' The row is still located by Traslado.Id, so the Id must exist in the database
                ' named by ConexionDataBase for the update to match a row.
                Return UpdateinBook(m_BookName6, ClsTrasladoValues, Nothing, Traslado.Id, ConexionDataBase)

            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Inserts one payment totals row. All twelve columns are tagged STRING, the numeric totals
        ''' included. The entity's Id is not among them, so the new row's key does not come from
        ''' Total.
        ''' </summary>
        Public Function Insert7(ByVal Total As CLS_PagosTotales, Optional Is_eFact_ReceivedCFD As Boolean = False) As Integer
            Try
                Dim ClsTotalValues As New List(Of CLS_FieldValues)
                With Total
                    ClsTotalValues.Add(New CLS_FieldValues("TotalRetencionesIVA", .TotalRetencionesIVA, FieldType.STRING))
                    ClsTotalValues.Add(New CLS_FieldValues("TotalRetencionesISR", .TotalRetencionesISR, FieldType.STRING))
                    ClsTotalValues.Add(New CLS_FieldValues("TotalRetencionesIEPS", .TotalRetencionesIEPS, FieldType.STRING))
                    ClsTotalValues.Add(New CLS_FieldValues("TotalTrasladosBaseIVA0", .TotalTrasladosBaseIVA0, FieldType.STRING))
                    ClsTotalValues.Add(New CLS_FieldValues("TotalTrasladosBaseIVA8", .TotalTrasladosBaseIVA8, FieldType.STRING))
                    ClsTotalValues.Add(New CLS_FieldValues("TotalTrasladosBaseIVA16", .TotalTrasladosBaseIVA16, FieldType.STRING))
                    ClsTotalValues.Add(New CLS_FieldValues("TotalTrasladosBaseIVAExento", .TotalTrasladosBaseIVAExento, FieldType.STRING))
                    ClsTotalValues.Add(New CLS_FieldValues("TotalTrasladosImpuestoIVA0", .TotalTrasladosImpuestoIVA0, FieldType.STRING))
                    ClsTotalValues.Add(New CLS_FieldValues("TotalTrasladosImpuestoIVA8", .TotalTrasladosImpuestoIVA8, FieldType.STRING))
                    ClsTotalValues.Add(New CLS_FieldValues("TotalTrasladosImpuestoIVA16", .TotalTrasladosImpuestoIVA16, FieldType.STRING))
                    ClsTotalValues.Add(New CLS_FieldValues("MontoTotalPagos", .MontoTotalPagos, FieldType.STRING))
                    ClsTotalValues.Add(New CLS_FieldValues("OperacionId", .OperacionId, FieldType.STRING))
                End With

                ' The flag picks the target book. True sends the row to m_BookNameR7. False, or
                ' leaving the argument out, sends it to m_BookName7. Both branches use
                ' ConnectionString.
                If Is_eFact_ReceivedCFD Then
                    Return InsertinBook(m_BookNameR7, ClsTotalValues, Nothing, ConnectionString)
                Else
                    Return InsertinBook(m_BookName7, ClsTotalValues, Nothing, ConnectionString)
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' This overload takes an explicit connection but has no book flag. Totals that belong in
        ''' m_BookNameR7 can only be inserted through the other overload.
        ''' </summary>
        Public Function Insert7(ByVal Total As CLS_PagosTotales, ByVal ConexionDataBase As String) As Integer
            Try
                Dim ClsTotalValues As New List(Of CLS_FieldValues)
                ' All four total methods build these same twelve fields in the same order, so a
                ' new column must be added to each of them.
                With Total
                    ClsTotalValues.Add(New CLS_FieldValues("TotalRetencionesIVA", .TotalRetencionesIVA, FieldType.STRING))
                    ClsTotalValues.Add(New CLS_FieldValues("TotalRetencionesISR", .TotalRetencionesISR, FieldType.STRING))
                    ClsTotalValues.Add(New CLS_FieldValues("TotalRetencionesIEPS", .TotalRetencionesIEPS, FieldType.STRING))
                    ClsTotalValues.Add(New CLS_FieldValues("TotalTrasladosBaseIVA0", .TotalTrasladosBaseIVA0, FieldType.STRING))
                    ClsTotalValues.Add(New CLS_FieldValues("TotalTrasladosBaseIVA8", .TotalTrasladosBaseIVA8, FieldType.STRING))
                    ClsTotalValues.Add(New CLS_FieldValues("TotalTrasladosBaseIVA16", .TotalTrasladosBaseIVA16, FieldType.STRING))
                    ClsTotalValues.Add(New CLS_FieldValues("TotalTrasladosBaseIVAExento", .TotalTrasladosBaseIVAExento, FieldType.STRING))
                    ClsTotalValues.Add(New CLS_FieldValues("TotalTrasladosImpuestoIVA0", .TotalTrasladosImpuestoIVA0, FieldType.STRING))
                    ClsTotalValues.Add(New CLS_FieldValues("TotalTrasladosImpuestoIVA8", .TotalTrasladosImpuestoIVA8, FieldType.STRING))
                    ClsTotalValues.Add(New CLS_FieldValues("TotalTrasladosImpuestoIVA16", .TotalTrasladosImpuestoIVA16, FieldType.STRING))
                    ClsTotalValues.Add(New CLS_FieldValues("MontoTotalPagos", .MontoTotalPagos, FieldType.STRING))
                    ClsTotalValues.Add(New CLS_FieldValues("OperacionId", .OperacionId, FieldType.STRING))
                End With

                ' The result of InsertinBook is returned as is.
                Return InsertinBook(m_BookName7, ClsTotalValues, Nothing, ConexionDataBase)

            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Overwrites the twelve total columns of the row keyed by Total.Id in m_BookName7. Id
        ''' serves only as the key and is never written as a column, so an Id of a row that does not
        ''' exist simply matches nothing.
        ''' </summary>
        Public Function Update7(ByVal Total As CLS_PagosTotales) As Integer
            Try
                Dim ClsTotalValues As New List(Of CLS_FieldValues)
                With Total
                    ClsTotalValues.Add(New CLS_FieldValues("TotalRetencionesIVA", .TotalRetencionesIVA, FieldType.STRING))
                    ClsTotalValues.Add(New CLS_FieldValues("TotalRetencionesISR", .TotalRetencionesISR, FieldType.STRING))
                    ClsTotalValues.Add(New CLS_FieldValues("TotalRetencionesIEPS", .TotalRetencionesIEPS, FieldType.STRING))
                    ClsTotalValues.Add(New CLS_FieldValues("TotalTrasladosBaseIVA0", .TotalTrasladosBaseIVA0, FieldType.STRING))
                    ClsTotalValues.Add(New CLS_FieldValues("TotalTrasladosBaseIVA8", .TotalTrasladosBaseIVA8, FieldType.STRING))
                    ClsTotalValues.Add(New CLS_FieldValues("TotalTrasladosBaseIVA16", .TotalTrasladosBaseIVA16, FieldType.STRING))
                    ClsTotalValues.Add(New CLS_FieldValues("TotalTrasladosBaseIVAExento", .TotalTrasladosBaseIVAExento, FieldType.STRING))
                    ClsTotalValues.Add(New CLS_FieldValues("TotalTrasladosImpuestoIVA0", .TotalTrasladosImpuestoIVA0, FieldType.STRING))
                    ClsTotalValues.Add(New CLS_FieldValues("TotalTrasladosImpuestoIVA8", .TotalTrasladosImpuestoIVA8, FieldType.STRING))
                    ClsTotalValues.Add(New CLS_FieldValues("TotalTrasladosImpuestoIVA16", .TotalTrasladosImpuestoIVA16, FieldType.STRING))
                    ClsTotalValues.Add(New CLS_FieldValues("MontoTotalPagos", .MontoTotalPagos, FieldType.STRING))
                    ClsTotalValues.Add(New CLS_FieldValues("OperacionId", .OperacionId, FieldType.STRING))
                End With

                ' Whatever count or code UpdateinBook produces is returned without adjustment.
                Return UpdateinBook(m_BookName7, ClsTotalValues, Nothing, Total.Id, ConnectionString)

            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Builds the same field list as the other Update7. The only difference is that the
        ''' connection string is supplied by the caller.
        ''' </summary>
        Public Function Update7(ByVal Total As CLS_PagosTotales, ByVal ConexionDataBase As String) As Integer
            Try
                Dim ClsTotalValues As New List(Of CLS_FieldValues)
                With Total
                    ClsTotalValues.Add(New CLS_FieldValues("TotalRetencionesIVA", .TotalRetencionesIVA, FieldType.STRING))
                    ClsTotalValues.Add(New CLS_FieldValues("TotalRetencionesISR", .TotalRetencionesISR, FieldType.STRING))
                    ClsTotalValues.Add(New CLS_FieldValues("TotalRetencionesIEPS", .TotalRetencionesIEPS, FieldType.STRING))
                    ClsTotalValues.Add(New CLS_FieldValues("TotalTrasladosBaseIVA0", .TotalTrasladosBaseIVA0, FieldType.STRING))
                    ClsTotalValues.Add(New CLS_FieldValues("TotalTrasladosBaseIVA8", .TotalTrasladosBaseIVA8, FieldType.STRING))
                    ClsTotalValues.Add(New CLS_FieldValues("TotalTrasladosBaseIVA16", .TotalTrasladosBaseIVA16, FieldType.STRING))
                    ClsTotalValues.Add(New CLS_FieldValues("TotalTrasladosBaseIVAExento", .TotalTrasladosBaseIVAExento, FieldType.STRING))
                    ClsTotalValues.Add(New CLS_FieldValues("TotalTrasladosImpuestoIVA0", .TotalTrasladosImpuestoIVA0, FieldType.STRING))
                    ClsTotalValues.Add(New CLS_FieldValues("TotalTrasladosImpuestoIVA8", .TotalTrasladosImpuestoIVA8, FieldType.STRING))
                    ClsTotalValues.Add(New CLS_FieldValues("TotalTrasladosImpuestoIVA16", .TotalTrasladosImpuestoIVA16, FieldType.STRING))
                    ClsTotalValues.Add(New CLS_FieldValues("MontoTotalPagos", .MontoTotalPagos, FieldType.STRING))
                    ClsTotalValues.Add(New CLS_FieldValues("OperacionId", .OperacionId, FieldType.STRING))
                End With

                ' The key again comes from Total.Id, so the caller must set Id before calling,
                ' typically from an earlier insert.
                Return UpdateinBook(m_BookName7, ClsTotalValues, Nothing, Total.Id, ConexionDataBase)

            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Marks the payment row keyed by PagoId in m_BookName2 as generated and records the
        ''' voucher and the voucher book it produced. Only these three columns are sent, and the
        ''' connection always comes from ConnectionString.
        ''' </summary>
        Public Function UpdatePagoGen(ByVal PagoId As Integer, ByVal ComprobanteId As Integer, ByVal ComprobanteBookId As Integer) As Integer
            Try
                Dim ClsPagoValues As New List(Of CLS_FieldValues)
                ' IsGenerated is always written as 1; nothing in this method ever sets it back to
                ' 0.
                ClsPagoValues.Add(New CLS_FieldValues("IsGenerated", 1, FieldType.BIGINT))
                ' Both identifiers are stored exactly as the caller passes them, with no check
                ' that the voucher exists.
                ClsPagoValues.Add(New CLS_FieldValues("ComprobanteId", ComprobanteId, FieldType.BIGINT))
                ClsPagoValues.Add(New CLS_FieldValues("ComprobanteBookId", ComprobanteBookId, FieldType.BIGINT))

                Dim Result As Integer = UpdateinBook(m_BookName2, ClsPagoValues, Nothing, PagoId, ConnectionString)

                ' Clamps the result so it is never negative. A result of 3 is returned as 3, while
                ' 0 or a negative value such as -1 both come back as 0. Callers can therefore test
                ' for success with a single greater-than-zero check. IIf yields an Object, which
                ' is converted to Integer on return.
                Return IIf(Result > 0, Result, 0)

            Catch ex As Exception
                Throw ex
            End Try
        End Function

    End Class
End Namespace
