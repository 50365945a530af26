' Stores payment-complement tax data in named books: withholdings (Retencion), transfers
' (Traslado), tax totals and related-document rows. They are written through the shared
' Functions.InsertinBook and Functions.UpdateinBook helpers. Each method copies the entity's
' properties into a list of CLS_FieldValues entries (column name, value, field type). It then
' passes that list, a book name and a connection string to the helper and returns the helper's
' integer result unchanged. The digit in each method name matches the book field it writes
' (m_BookName3 to m_BookName6), and the R-prefixed books are used only when a caller sets
' Is_eFact_ReceivedCFD. Overloads without a connection argument use the ConnectionString member,
' and the others use the ConexionDataBase string passed in.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.BusinessObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.Core.EntityObjects
Imports LORVAVEX.MINETRA.Core.DataLayer.Utils
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums
Imports System.Data.SqlClient

Namespace Global.LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer

    Partial Public Class CLS_ComplementosPagosDAL : Inherits Facturak.CLS_BaseDataObject

        'Inserción de Campos para el Libro de Complementos de Pago Transversal de Documentos Relacionados

        'Inserción de Campos para el Libro de Complementos de Pago de Impuestos

        'Inserción de Campos para el Libro de Complementos de Pago de Retenciones

        'Inserción de Campos para el Libro de Complementos de Pago de Traslados

        Public Function Update3(ByVal Doc As CLS_DoctoRelacionado, ByVal ConexionDataBase As String) As Integer
            ' Update3 rewrites one related-document row in m_BookName3 through the given
            ' connection; there is no overload here that uses ConnectionString or a received-CFD
            ' book for this level.
            Try
                Dim LFV As New List(Of CLS_FieldValues)

                With Doc
                    ' Only Id goes through CStr and is typed NumericoFijo; every other value,
                    ' including amounts such as ImpPagado and TipoCambioDR, is passed as-is and
                    ' typed TextoLibre, so its text form depends on how the entity stores it.
                    LFV.Add(New CLS_FieldValues("NUM_DOC", CStr(.Id), FieldType.NumericoFijo))
                    LFV.Add(New CLS_FieldValues("IdDocumento", .IdDocumento, FieldType.TextoLibre))
                    LFV.Add(New CLS_FieldValues("Serie", .Serie, FieldType.TextoLibre))
                    LFV.Add(New CLS_FieldValues("Folio", .Folio, FieldType.TextoLibre))
                    LFV.Add(New CLS_FieldValues("MonedaDR", .MonedaDR, FieldType.TextoLibre))
                    LFV.Add(New CLS_FieldValues("TipoCambioDR", .TipoCambioDR, FieldType.TextoLibre))
                    LFV.Add(New CLS_FieldValues("MetodoDePagoDR", .MetodoDePagoDR, FieldType.TextoLibre))
                    LFV.Add(New CLS_FieldValues("NumParcialidad", .NumParcialidad, FieldType.TextoLibre))
                    LFV.Add(New CLS_FieldValues("ImpSaldoAnt", .ImpSaldoAnt, FieldType.TextoLibre))
                    LFV.Add(New CLS_FieldValues("ImpPagado", .ImpPagado, FieldType.TextoLibre))
                    LFV.Add(New CLS_FieldValues("ImpSaldoInsoluto", .ImpSaldoInsoluto, FieldType.TextoLibre))
                    LFV.Add(New CLS_FieldValues("ObjetoImpDR", .ObjetoImpDR, FieldType.TextoLibre))


                End With


                ' Doc.Id is both the NUM_DOC value in the list and the key argument given to
                ' UpdateinBook, so both always refer to the same row; the third argument is
                ' Nothing in every helper call in this class.
                Return Functions.UpdateinBook(m_BookName3, LFV, Nothing, Doc.Id, ConexionDataBase)

            Catch ex As Exception
                ' Any failure, including a NullReferenceException when Doc is Nothing and the With
                ' block reads .Id, reaches the caller as an exception rather than as a return
                ' value.
                Throw ex

            End Try
        End Function
        ''' <summary>
        ''' The flag selects the book. Insert4(imp) writes to m_BookName4, and Insert4(imp, True)
        ''' writes to m_BookNameR4, both on ConnectionString. A String second argument binds to the
        ''' ConexionDataBase overload instead.
        ''' </summary>
        Overloads Function Insert4(ByVal Impuestos As CLS_Impuestos, Optional ByVal Is_eFact_ReceivedCFD As Boolean = False) As Integer
            Try
                Dim LFV As New List(Of CLS_FieldValues)
                With Impuestos
                    LFV.Add(New CLS_FieldValues("TotalImpuestosRetenidos", .TotalImpuestosRetenidos, FieldType.TextoLibre))
                    LFV.Add(New CLS_FieldValues("TotalImpuestosTrasladados", .TotalImpuestosTrasladados, FieldType.TextoLibre))
                    ' OperacionId is the only numeric column in the tax-totals insert; the two
                    ' totals go in as free text.
                    LFV.Add(New CLS_FieldValues("OperacionId", CStr(.OperacionId), FieldType.NumericoFijo))
                End With
                ' Only the book name depends on the flag; the field list is identical for both
                ' targets.
                If Is_eFact_ReceivedCFD Then
                    Return Functions.InsertinBook(m_BookNameR4, LFV, Nothing, ConnectionString)
                Else
                    Return Functions.InsertinBook(m_BookName4, LFV, Nothing, ConnectionString)
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' This overload has no received-CFD switch and always writes to m_BookName4, whatever
        ''' connection string is supplied.
        ''' </summary>
        Overloads Function Insert4(ByVal Impuestos As CLS_Impuestos, ByVal ConexionDataBase As String) As Integer
            Try
                Dim LFV As New List(Of CLS_FieldValues)
                With Impuestos
                    LFV.Add(New CLS_FieldValues("TotalImpuestosRetenidos", .TotalImpuestosRetenidos, FieldType.TextoLibre))
                    LFV.Add(New CLS_FieldValues("TotalImpuestosTrasladados", .TotalImpuestosTrasladados, FieldType.TextoLibre))
                    LFV.Add(New CLS_FieldValues("OperacionId", CStr(.OperacionId), FieldType.NumericoFijo))
                End With
                Return Functions.InsertinBook(m_BookName4, LFV, Nothing, ConexionDataBase)
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Update4 sends NUM_DOC and both totals keyed by Impuestos.Id. OperacionId is not in the
        ''' list, so this update does not send that column.
        ''' </summary>
        Public Function Update4(ByVal Impuestos As CLS_Impuestos) As Integer
            Try
                Dim LFV As New List(Of CLS_FieldValues)

                With Impuestos
                    LFV.Add(New CLS_FieldValues("NUM_DOC", CStr(.Id), FieldType.NumericoFijo))
                    LFV.Add(New CLS_FieldValues("TotalImpuestosRetenidos", .TotalImpuestosRetenidos, FieldType.TextoLibre))
                    LFV.Add(New CLS_FieldValues("TotalImpuestosTrasladados", .TotalImpuestosTrasladados, FieldType.TextoLibre))

                End With

                Return Functions.UpdateinBook(m_BookName4, LFV, Nothing, Impuestos.Id, ConnectionString)

            Catch ex As Exception
                Throw ex

            End Try
        End Function
        ''' <summary>
        ''' This is the same field list as the parameterless Update4 but on an explicit connection;
        ''' a column added to one Update4 or Insert4 list has to be added to its sibling overloads
        ''' to keep the books consistent.
        ''' </summary>
        Public Function Update4(ByVal Impuestos As CLS_Impuestos, ByVal ConexionDataBase As String) As Integer
            Try
                Dim LFV As New List(Of CLS_FieldValues)

                With Impuestos
                    LFV.Add(New CLS_FieldValues("NUM_DOC", CStr(.Id), FieldType.NumericoFijo))
                    LFV.Add(New CLS_FieldValues("TotalImpuestosRetenidos", .TotalImpuestosRetenidos, FieldType.TextoLibre))
                    LFV.Add(New CLS_FieldValues("TotalImpuestosTrasladados", .TotalImpuestosTrasladados, FieldType.TextoLibre))
                End With
                Return Functions.UpdateinBook(m_BookName4, LFV, Nothing, Impuestos.Id, ConexionDataBase)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Insert5 stores one withholding row. Base goes through CStr and is typed NumericoFijo,
        ''' while Importe and TasaOCuota stay TextoLibre.
        ''' </summary>
        Overloads Function Insert5(ByVal Retencion As CLS_Retencion, Optional ByVal Is_eFact_ReceivedCFD As Boolean = False) As Integer
            Try
                Dim LFV As New List(Of CLS_FieldValues)
                With Retencion
                    LFV.Add(New CLS_FieldValues("Impuesto", .Impuesto, FieldType.TextoLibre))
                    LFV.Add(New CLS_FieldValues("Importe", .Importe, FieldType.TextoLibre))
                    LFV.Add(New CLS_FieldValues("OperacionId", CStr(.OperacionId), FieldType.NumericoFijo))
                    ' CStr uses the current culture, so the text handed over for Base follows the
                    ' thread's number format.
                    LFV.Add(New CLS_FieldValues("Base", CStr(.Base), FieldType.NumericoFijo))
                    LFV.Add(New CLS_FieldValues("Retencion", .Retencion, FieldType.TextoLibre))
                    LFV.Add(New CLS_FieldValues("TasaOCuota", .TasaOCuota, FieldType.TextoLibre))
                    LFV.Add(New CLS_FieldValues("TipoFactor", .TipoFactor, FieldType.TextoLibre))
                End With
                ' As in Insert4, True redirects the row to m_BookNameR5 and False or an omitted
                ' flag targets m_BookName5, both on ConnectionString.
                If Is_eFact_ReceivedCFD Then
                    Return Functions.InsertinBook(m_BookNameR5, LFV, Nothing, ConnectionString)
                Else
                    Return Functions.InsertinBook(m_BookName5, LFV, Nothing, ConnectionString)
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' With an explicit connection the withholding always goes to m_BookName5; there is no path
        ''' to m_BookNameR5 from this overload.
        ''' </summary>
        Overloads Function Insert5(ByVal Retencion As CLS_Retencion, ByVal ConexionDataBase As String) As Integer
            Try
                Dim LFV As New List(Of CLS_FieldValues)
                With Retencion
                    LFV.Add(New CLS_FieldValues("Impuesto", .Impuesto, FieldType.TextoLibre))
                    LFV.Add(New CLS_FieldValues("Importe", .Importe, FieldType.TextoLibre))
                    LFV.Add(New CLS_FieldValues("OperacionId", CStr(.OperacionId), FieldType.NumericoFijo))
                    LFV.Add(New CLS_FieldValues("Base", CStr(.Base), FieldType.NumericoFijo))
                    LFV.Add(New CLS_FieldValues("Retencion", .Retencion, FieldType.TextoLibre))
                    LFV.Add(New CLS_FieldValues("TasaOCuota", .TasaOCuota, FieldType.TextoLibre))
                    LFV.Add(New CLS_FieldValues("TipoFactor", .TipoFactor, FieldType.TextoLibre))
                End With
                Return Functions.InsertinBook(m_BookName5, LFV, Nothing, ConexionDataBase)
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Update5 resends every Insert5 column except OperacionId, prefixed by NUM_DOC, and
        ''' locates the row with Retencion.Id on ConnectionString.
        ''' </summary>
        Public Function Update5(ByVal Retencion As CLS_Retencion) As Integer
            Try
                Dim LFV As New List(Of CLS_FieldValues)

                With Retencion
                    LFV.Add(New CLS_FieldValues("NUM_DOC", CStr(.Id), FieldType.NumericoFijo))
                    LFV.Add(New CLS_FieldValues("Impuesto", .Impuesto, FieldType.TextoLibre))
                    LFV.Add(New CLS_FieldValues("Importe", .Importe, FieldType.TextoLibre))
                    LFV.Add(New CLS_FieldValues("Base", CStr(.Base), FieldType.NumericoFijo))
                    LFV.Add(New CLS_FieldValues("Retencion", .Retencion, FieldType.TextoLibre))
                    LFV.Add(New CLS_FieldValues("TasaOCuota", .TasaOCuota, FieldType.TextoLibre))
                    LFV.Add(New CLS_FieldValues("TipoFactor", .TipoFactor, FieldType.TextoLibre))
                End With

                Return Functions.UpdateinBook(m_BookName5, LFV, Nothing, Retencion.Id, ConnectionString)

            Catch ex As Exception
                Throw ex

            End Try
        End Function
        ''' <summary>
        ''' This is identical to the previous Update5 except that the row is updated through the
        ''' connection string passed in.
        ''' </summary>
        Public Function Update5(ByVal Retencion As CLS_Retencion, ByVal ConexionDataBase As String) As Integer
            Try
                Dim LFV As New List(Of CLS_FieldValues)

                With Retencion
                    LFV.Add(New CLS_FieldValues("NUM_DOC", CStr(.Id), FieldType.NumericoFijo))
                    LFV.Add(New CLS_FieldValues("Impuesto", .Impuesto, FieldType.TextoLibre))
                    LFV.Add(New CLS_FieldValues("Importe", .Importe, FieldType.TextoLibre))
                    LFV.Add(New CLS_FieldValues("Base", CStr(.Base), FieldType.NumericoFijo))
                    LFV.Add(New CLS_FieldValues("Retencion", .Retencion, FieldType.TextoLibre))
                    LFV.Add(New CLS_FieldValues("TasaOCuota", .TasaOCuota, FieldType.TextoLibre))
                    LFV.Add(New CLS_FieldValues("TipoFactor", .TipoFactor, FieldType.TextoLibre))
                End With

                Return Functions.UpdateinBook(m_BookName5, LFV, Nothing, Retencion.Id, ConexionDataBase)

            Catch ex As Exception
                Throw ex

            End Try
        End Function

        ''' <summary>
        ''' Insert6 stores one transfer row with the same columns as Insert5, but with Traslado in
        ''' place of Retencion and the entries listed in a different order.
        ''' </summary>
        Overloads Function Insert6(ByVal Traslado As CLS_Traslado, Optional ByVal Is_eFact_ReceivedCFD As Boolean = False) As Integer
            Try
                Dim LFV As New List(Of CLS_FieldValues)
                With Traslado
                    LFV.Add(New CLS_FieldValues("Impuesto", .Impuesto, FieldType.TextoLibre))
                    LFV.Add(New CLS_FieldValues("TipoFactor", .TipoFactor, FieldType.TextoLibre))
                    LFV.Add(New CLS_FieldValues("TasaOCuota", .TasaOCuota, FieldType.TextoLibre))
                    LFV.Add(New CLS_FieldValues("Importe", .Importe, FieldType.TextoLibre))
                    LFV.Add(New CLS_FieldValues("OperacionId", CStr(.OperacionId), FieldType.NumericoFijo))
                    LFV.Add(New CLS_FieldValues("Traslado", .Traslado, FieldType.TextoLibre))
                    ' Base is again the only value besides OperacionId that is converted with CStr
                    ' and marked NumericoFijo.
                    LFV.Add(New CLS_FieldValues("Base", CStr(.Base), FieldType.NumericoFijo))
                End With
                ' True writes to m_BookNameR6 and otherwise m_BookName6 is used; no Update6 is
                ' defined alongside these inserts.
                If Is_eFact_ReceivedCFD Then
                    Return Functions.InsertinBook(m_BookNameR6, LFV, Nothing, ConnectionString)
                Else
                    Return Functions.InsertinBook(m_BookName6, LFV, Nothing, ConnectionString)
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Like the other explicit-connection inserts, this overload ignores the received-CFD books
        ''' and always targets m_BookName6.
        ''' </summary>
        Overloads Function Insert6(ByVal Traslado As CLS_Traslado, ByVal ConexionDataBase As String) As Integer
            Try
                Dim LFV As New List(Of CLS_FieldValues)
                With Traslado
                    LFV.Add(New CLS_FieldValues("Impuesto", .Impuesto, FieldType.TextoLibre))
                    LFV.Add(New CLS_FieldValues("TipoFactor", .TipoFactor, FieldType.TextoLibre))
                    LFV.Add(New CLS_FieldValues("TasaOCuota", .TasaOCuota, FieldType.TextoLibre))
                    LFV.Add(New CLS_FieldValues("Importe", .Importe, FieldType.TextoLibre))
                    LFV.Add(New CLS_FieldValues("OperacionId", CStr(.OperacionId), FieldType.NumericoFijo))
                    LFV.Add(New CLS_FieldValues("Traslado", .Traslado, FieldType.TextoLibre))
                    LFV.Add(New CLS_FieldValues("Base", CStr(.Base), FieldType.NumericoFijo))
                End With
                ' The integer returned here, as in every method of this class, is exactly what
                ' InsertinBook returns; nothing in this class inspects or adjusts it.
                Return Functions.InsertinBook(m_BookName6, LFV, Nothing, ConexionDataBase)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

    End Class

End Namespace
