' Builds accounting movements (CLS_PolizaInfo) for invoices and credit notes, and checks whether a
' document already has a posted entry or falls before the accounting close. Inserta_Ajuste and
' ObtenPolizaInfoParaPolizaNC only fill and return movement objects; saving them is left to the
' caller. The two Mensaje_ functions read the first header row of a book document and query
' Polizas through the two Existe lookups. When a matching entry is found they may write its
' NumPoliza back into the header and save the document; otherwise they compare the document date
' with the first day of the period held in AnioProceso and MesProceso. The methods share the class
' members IdCapturaContable, AnioProceso, MesProceso and ConfigGralCxCInfo.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace BusinessLayer.Procesos
Partial Public Class CLS_ContabilizaBAL


    ''' <summary>
    ''' Returns one balancing movement for Movtos without adding it to the list, so the caller must
    ''' append it. Movtos must not be Nothing, because its Cargo and Credito values are summed
    ''' below.
    ''' </summary>
    Public Function Inserta_Ajuste(StatusFactura As [String], rowFactura As DataRow, cuenta_Ajuste As [String], FhaPoliza As DateTime, Movtos As List(Of DefaultBooks.CLS_PolizaInfo))
        Dim Poliza_AjusteInfo As New DefaultBooks.CLS_PolizaInfo()
        Try
            ' se inserta el mov. que hace que cuadre la póliza
            With Poliza_AjusteInfo
                ' Defaults for a live document; the "Cancelado" branch further down replaces both
                ' keys with "Tesoreria".
                .CveBusqueda1 = "Cliente"
                .CveBusqueda2 = "Cliente"
                .Estatus = "Alta"
                .CveCtaContable = cuenta_Ajuste
                .CveDepartamento = "General"
                .EstatusDet = 0

                '' se obtiene la descripción de la cuenta contable
                Dim CuentaContableInfo As DefaultBooks.CLS_CuentaContableInfo = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL().GetCuentaInfo(cuenta_Ajuste)
                ' Any exception from the account lookup or from reading Descripcion ends in the
                ' Catch at the bottom and is rethrown with the Spanish prefix.
                .DescripCuenta = CuentaContableInfo.Descripcion

                ' Reference is "IVA", series, number, " de " and customer key, capped at 150
                ' characters; Serie "A", NumDocumento 123 and CveCliente "C01" give "IVAA123 de
                ' C01".
                .ReferenciaMovto = PROCNASA.Funciones.StringLimit("IVA" & rowFactura("Serie") & rowFactura("NumDocumento") & " de " & rowFactura("CveCliente"), 150)
                .FechaPoliza = FhaPoliza

                ' FechaMovto records when the movement was built, while FechaPoliza and
                ' FechaDocumento come from the arguments and the row.
                .FechaMovto = Now
                .FechaDocumento = rowFactura("Fecha")

                ' A cancelled document is posted under Tesoreria on its registration date instead
                ' of FhaPoliza, so the period set at the end follows FhaRegistro.
                If StatusFactura = "Cancelado" Then
                    .CveBusqueda1 = "Tesoreria"
                    .CveBusqueda2 = "Tesoreria"
                    .FechaPoliza = rowFactura("FhaRegistro")
                End If

                .FolioPoliza = 0
                ' NumPoliza holds the document number, which is the column
                ' ExisteNotaDeCreditoEnPolizas matches on.
                .NumPoliza = rowFactura("NumDocumento")
                .IdCapturaContable = IdCapturaContable
                .NumMovimiento = 1

                Dim nCargos As Double = 0
                Dim nCreditos As Double = 0

                ' Totals over every movement in the list, regardless of account, to find how far
                ' the entry is out of balance.
                For Each nRengPoliza As DefaultBooks.CLS_PolizaInfo In Movtos
                    nCargos += nRengPoliza.Cargo
                    nCreditos += nRengPoliza.Credito
                Next

                ' The difference goes on the opposite side: charges 1160 against credits 1000 give
                ' Credito 160 and Cargo 0. When the totals are equal, the Else branch leaves both
                ' at 0.
                If nCargos > nCreditos Then
                    .Cargo = 0
                    .Credito = nCargos - nCreditos
                Else
                    .Cargo = nCreditos - nCargos
                    .Credito = 0
                End If

                .NumReferencia = 0
                .ReferPoliza = String.Empty
                ' Must stay after the cancellation override above, because the period is read from
                ' the final FechaPoliza.
                .MesProceso = .FechaPoliza.Month
                .AnioProceso = .FechaPoliza.Year
            End With

            Return Poliza_AjusteInfo
        Catch ex As Exception
            ' The wrapper keeps only the original message text, appended directly after the
            ' prefix.
            Throw New Exception("Error al Generar Movimientos del Árbol de Contabilidad" + ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Aquí se valida si el documento fue modificado después del cierre contable
    ''' </summary>
    ''' <param name="oBookDoc"></param>
    ''' <returns></returns>
    Private Function Mensaje_FacturaPolizaCerrada(oBookDoc As CoreFoundation.eBook.BusinessLayer.CLS_Book_Document) As String
        ' An empty string means no warning; any non-empty result explains why the invoice should
        ' not simply be reposted.
        Dim Msj As String = String.Empty
        Try
            ' Needs at least one header row; an empty dtEnc throws, and the Catch below wraps the
            ' error.
            Dim _row As DataRow = DirectCast(oBookDoc.dtEnc.Rows(0), DataRow)
            Dim PolizaExistente As DataRow = ExisteNotaDeCreditoEnPolizas(_row("NumDocumento"))

            Dim mIdentif__, mIdentif_ As String

            ' An existing Cliente entry takes priority: the message is returned at once and the
            ' closing-date test is skipped.
            If PolizaExistente IsNot Nothing Then
                mIdentif__ = PolizaExistente("CveBusqueda1").ToString.Trim
                mIdentif_ = PolizaExistente("Estatus").ToString.Trim
                Dim mNumPolizaPrefer As String = PolizaExistente("NumPoliza").ToString.Trim
                Msj = "Factura modificada Poliza (" + mIdentif__ + ") Estatus (" + mIdentif_ + ")" + " Prefirma " + mNumPolizaPrefer
                ' Stores the found entry number only when FolPrepoliza is blank and saves the
                ' whole document, so calling this check can change stored data.
                If String.IsNullOrEmpty(_row("FolPrepoliza").ToString.Trim) Then
                    oBookDoc.dtEnc.Rows(0)("FolPrepoliza") = mNumPolizaPrefer
                    oBookDoc.Save()
                End If
                Return Msj
            End If

            'Obtiene el mes de la fecha de la factura
            Dim mMes As Integer
            Dim mAnio As Integer

            ' The invoice check uses the Fecha column; the credit-note check below uses
            ' FhaRegistro instead.
            Dim mFechaFactura As DateTime = _row("Fecha")

            mMes = DateAndTime.Month(mFechaFactura)
            mAnio = DateAndTime.Year(mFechaFactura)

            'Si la fecha de la factura es menor que el último cierre, notifica al usuario
            If mFechaFactura < New DateTime(AnioProceso, MesProceso, 1) Then
                ' With MesProceso 5 the cutoff is day 1 of month 5 of AnioProceso, so an invoice
                ' dated in month 4 gets this message. An out-of-range MesProceso or AnioProceso
                ' makes the DateTime constructor throw, and the Catch wraps that error.
                Msj = "Factura Emitida Antes del cierre contable " & MesProceso & "/" & AnioProceso & "."
                Return Msj
            End If

            Return Msj

        Catch ex As Exception
            Throw New Exception(String.Format("Error al revisar factura modificada, {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Consulta el documento de Nota de Crédito en Polizas
    ''' </summary>
    ''' <param name="FolioFactura">Folio Documento (NumDocumento)</param>
    ''' <returns>DataRow Poliza</returns>
    Public Shared Function ExisteNotaDeCreditoEnPolizas(FolioFactura As String) As DataRow
        ' Shared, so it needs no instance state; it returns the first Cliente row of Polizas whose
        ' NumPoliza equals the folio, or Nothing.
        Dim mRowPolizas As DataRow = Nothing

        Try

            ' A Nothing folio becomes an empty string, and single quotes are doubled so the value
            ' stays inside the SQL literal. The nolock hint reads without taking shared locks.
            Dim mSqlMov As String = String.Format("Select * from Polizas (nolock) Where NumPoliza = '{0}' and CveBusqueda2 = 'Cliente' ", If(FolioFactura, String.Empty).Replace("'", "''"))
            Dim mTableMov As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset = New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("Polizas", mSqlMov)

            If mTableMov.HeaderTable IsNot Nothing Then
                ' No ORDER BY is given, so when several rows match, the row returned is whichever
                ' the query yields first.
                If mTableMov.HeaderTable.Rows.Count > 0 Then
                    mRowPolizas = mTableMov.HeaderTable.Rows(0)
                End If
            End If

        Catch ex As Exception
            Throw ex
        End Try
        Return mRowPolizas
    End Function

    ''' <summary>
    ''' Runs the same checks as the invoice version for a credit note, but reads FolPoliza rather
    ''' than FolPrepoliza and looks in Tesoreria rows.
    ''' </summary>
    Private Function Mensaje_FacturaPolizaCerrada_NC(oBookDoc As CoreFoundation.eBook.BusinessLayer.CLS_Book_Document) As String
        Dim mMsg As String = String.Empty

        Try
            Dim mRowEnc As DataRow = DirectCast(oBookDoc.dtEnc.Rows(0), DataRow)

            Dim mFolPolizaNC As String = mRowEnc("FolPoliza").ToString.Trim

            ' Any non-blank FolPoliza counts as already posted and returns at once, before any
            ' database lookup.
            If mFolPolizaNC > "" Then
                mMsg = "NC modificada Poliza (" + mFolPolizaNC
                Return mMsg
            End If

            ' Looks for a cancelled entry, meaning one stored under Tesoreria for this document
            ' number.
            Dim mRowPolizaCanceladaBook As DataRow = ExisteNotaDeCreditoCanceladaEnPolizas(mRowEnc("NumDocumento"))

            If mRowPolizaCanceladaBook IsNot Nothing Then
                Dim mIdentif__ As String = mRowPolizaCanceladaBook("CveBusqueda1").ToString.Trim
                Dim mIdentif_ As String = mRowPolizaCanceladaBook("Estatus").ToString.Trim
                Dim mNumPolizaPrefer As String = mRowPolizaCanceladaBook("NumPoliza").ToString.Trim

                mMsg = "NC modificada Poliza (" + mIdentif__ + ") Estatus (" + mIdentif_ + ")" + " Prefirma " + mNumPolizaPrefer

                ' FolPoliza is blank here, because a non-blank value returned above, so the
                ' write-back and Save run whenever a Tesoreria row is found.
                If String.IsNullOrEmpty(mFolPolizaNC) Then
                    oBookDoc.dtEnc.Rows(0)("FolPoliza") = mNumPolizaPrefer
                    oBookDoc.Save()
                End If

                Return mMsg
            End If

            Dim mMes As Integer
            Dim mAnio As Integer

            ' The credit note is judged by its registration date, not by its document date.
            Dim mFechaNC As DateTime = mRowEnc("FhaRegistro")

            mMes = DateAndTime.Month(mFechaNC)
            mAnio = DateAndTime.Year(mFechaNC)

            ' Uses the same cutoff as the invoice check: day 1 of month MesProceso in year
            ' AnioProceso.
            If mFechaNC < New DateTime(AnioProceso, MesProceso, 1) Then
                mMsg = "NC Emitida Antes del cierre contable " & MesProceso & "/" & AnioProceso & "."
                Return mMsg
            End If

            Return mMsg
        Catch ex As Exception
            Throw New Exception(String.Format("Error al revisar nota crédito modificada, {0}", ex.Message))
        End Try

    End Function

    ''' <summary>
    ''' Consulta el documento de Nota de Crédito cancelado en Polizas
    ''' </summary>
    ''' <param name="FolioFactura">Folio Documento (NumDocumento)</param>
    ''' <returns>DataRow Poliza</returns>
    Public Function ExisteNotaDeCreditoCanceladaEnPolizas(FolioFactura As String) As DataRow
        ' Returns the first matching Tesoreria row, or Nothing when the query finds none.
        Dim mRowPolizas As DataRow = Nothing

        Try

            ' Like ExisteNotaDeCreditoEnPolizas, but it matches any Tesoreria row for the
            ' folio, where cancelled entries are written.
            Dim mSqlMov As String = String.Format("Select * from Polizas (nolock) Where NumPoliza = '{0}' and CveBusqueda2 = 'Tesoreria' ", If(FolioFactura, String.Empty).Replace("'", "''"))
            Dim mTableMov As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset = New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("Polizas", mSqlMov)

            If mTableMov.HeaderTable IsNot Nothing Then
                If mTableMov.HeaderTable.Rows.Count > 0 Then
                    mRowPolizas = mTableMov.HeaderTable.Rows(0)
                End If
            End If

        Catch ex As Exception
            Throw ex
        End Try
        Return mRowPolizas
    End Function

    ''' <summary>
    ''' Builds the credit note's movements. With more than one related document it creates one
    ''' movement per related row; otherwise it creates one movement from the header Total. FolAux
    ''' becomes FolioPoliza on every movement.
    ''' </summary>
    Private Function ObtenPolizaInfoParaPolizaNC(ByVal CveCuentaCliente As String, Estatus As String, rowFactura As DataRow, CveCtaContable As String, ByVal FolAux As Integer) As List(Of DefaultBooks.CLS_PolizaInfo)
        Try
            Dim PolizaSaldoInfo As DefaultBooks.CLS_PolizaInfo
            Dim rowDocRelac As DataRow
            Dim mCtrl_DocBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL
            Dim dtPolInfo As New DataTable
            Dim mPolInfoColection As New List(Of DefaultBooks.CLS_PolizaInfo)

            dtPolInfo = mCtrl_DocBAL.GetDocumentoRelacionTable(rowFactura("IdEmpresa"), rowFactura("IdDocumento"))
            ' Only more than one related row uses the loop. A single related row, an empty table
            ' or Nothing all fall to the Else branch.
            If dtPolInfo IsNot Nothing AndAlso dtPolInfo.Rows.Count > 1 Then
                For Each rowDocRelac In dtPolInfo.Rows
                    PolizaSaldoInfo = New DefaultBooks.CLS_PolizaInfo
                    With PolizaSaldoInfo
                        .CveBusqueda1 = "Cliente"
                        .CveBusqueda2 = "Cliente"
                        If Estatus = "Cancelado" Then
                            .CveBusqueda1 = "Tesoreria"
                            .CveBusqueda2 = "Tesoreria"
                        End If
                        .Estatus = "Alta"
                        .CveCtaContable = CveCtaContable
                        .CveDepartamento = "General"
                        .EstatusDet = 0
                        '' se obtiene la descripción de la cuenta contable
                        Dim CuentaContableInfo As DefaultBooks.CLS_CuentaContableInfo = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL().GetCuentaInfo(CveCtaContable)
                        .DescripCuenta = CuentaContableInfo.Descripcion

                        ' Appends the related series and number, so related documents A10 and A11
                        ' get references ending " al A10" and " al A11". The text is capped at 150
                        ' characters.
                        .ReferenciaMovto = PROCNASA.Funciones.StringLimit("Ajuste Nota de Credito " & rowFactura("Serie") & rowFactura("NumDocumento") & " de " & rowFactura("CveCliente") & " al " & rowDocRelac("SerieRef") & rowDocRelac("NumDocumento"), 150)
                        If Estatus = "Cancelado" Then
                            ' The cancelled text puts the customer key straight after the number,
                            ' without " de ".
                            .ReferenciaMovto = PROCNASA.Funciones.StringLimit("Ajuste Nota de Credito Cancelado " & rowFactura("Serie") & rowFactura("NumDocumento") & rowFactura("CveCliente") & " al " & rowDocRelac("SerieRef") & rowDocRelac("NumDocumento"), 150)
                        End If
                        ' A cancelled credit note is dated by FhaRegistro, but MesProceso and
                        ' AnioProceso below still come from Fecha.
                        .FechaPoliza = rowFactura("Fecha")
                        If Estatus = "Cancelado" Then
                            .FechaPoliza = rowFactura("FhaRegistro")
                        End If

                        .FechaMovto = Now
                        .FechaDocumento = rowFactura("Fecha")
                        .FolioPoliza = FolAux

                        .NumPoliza = rowFactura("NumDocumento")

                        .SerieReferencia = rowFactura("Serie")
                        .IdCapturaContable = IdCapturaContable
                        .NumMovimiento = 1
                        ' Each related Total is posted as a credit, or as a charge when the note
                        ' is cancelled; totals of 300 and 200 give two credits of 300 and 200.
                        If Estatus <> "Cancelado" Then
                            .Cargo = 0
                            .Credito = rowDocRelac("Total")
                        Else
                            .Cargo = rowDocRelac("Total")
                            .Credito = 0
                        End If
                        ' Ties each movement to the related document number rather than to the
                        ' credit note itself.
                        .NumReferencia = rowDocRelac("NumDocumento")
                        .ReferPoliza = String.Empty
                        .MesProceso = Month(rowFactura("Fecha"))
                        .AnioProceso = Year(rowFactura("Fecha"))
                        .UUIDxml = rowFactura("UUIDxml").ToString.Trim
                    End With
                    mPolInfoColection.Add(PolizaSaldoInfo)
                Next
            Else
                PolizaSaldoInfo = New DefaultBooks.CLS_PolizaInfo
                With PolizaSaldoInfo
                    .CveBusqueda1 = "Cliente"
                    .CveBusqueda2 = "Cliente"
                    If Estatus = "Cancelado" Then
                        .CveBusqueda1 = "Tesoreria"
                        .CveBusqueda2 = "Tesoreria"
                    End If
                    .Estatus = "Alta"
                    .CveCtaContable = CveCtaContable
                    .CveDepartamento = "General"
                    .EstatusDet = 0
                    '' se obtiene la descripción de la cuenta contable de ajuste
                    Dim mCuentaContableBAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL()
                    ' Loads the receivables settings when none are held or when their Id is not
                    ' positive. The result is kept in the member and reused on later calls.
                    If ConfigGralCxCInfo Is Nothing Or (ConfigGralCxCInfo IsNot Nothing AndAlso Not (ConfigGralCxCInfo.Id > 0)) Then
                        ConfigGralCxCInfo = CargaConfiguracionGeneralCxC()
                    End If
                    ' In this branch the description comes from the configured adjustment account,
                    ' CveCtaAjuste, while CveCtaContable is still set from the parameter.
                    Dim CuentaContableInfo As DefaultBooks.CLS_CuentaContableInfo = mCuentaContableBAL.GetCuentaInfo(ConfigGralCxCInfo.CveCtaAjuste)
                    .DescripCuenta = CuentaContableInfo.Descripcion

                    .ReferenciaMovto = PROCNASA.Funciones.StringLimit("Ajuste Nota de Credito " & rowFactura("Serie") & rowFactura("NumDocumento") & " de " & rowFactura("CveCliente"), 150)
                    If Estatus = "Cancelado" Then
                        .ReferenciaMovto = PROCNASA.Funciones.StringLimit("Ajuste Nota de Credito Cancelado " & rowFactura("Serie") & rowFactura("NumDocumento") & rowFactura("CveCliente"), 150)
                    End If
                    .FechaPoliza = rowFactura("Fecha")
                    If Estatus = "Cancelado" Then
                        .FechaPoliza = rowFactura("FhaRegistro")
                    End If

                    .FechaMovto = Now
                    .FechaDocumento = rowFactura("Fecha")
                    .FolioPoliza = FolAux
                    .NumPoliza = rowFactura("NumDocumento")
                    .SerieReferencia = rowFactura("Serie")
                    .IdCapturaContable = IdCapturaContable
                    .NumMovimiento = 1
                    ' A single movement carries the whole header Total, again on the credit side
                    ' unless the note is cancelled.
                    If Estatus <> "Cancelado" Then
                        .Cargo = 0
                        .Credito = rowFactura("Total")
                    Else
                        .Cargo = rowFactura("Total")
                        .Credito = 0

                    End If
                    ' When UUIDRef is present and resolves to a folio, that folio is the
                    ' reference. A DBNull UUIDRef or an empty lookup result falls back to the
                    ' note's own NumDocumento.
                    If Not IsDBNull(rowFactura("UUIDRef")) Then
                        Dim mControl As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL
                        Dim mFolioxUUID As String = mControl.GetFolioxUUID(rowFactura("UUIDRef").ToString.Trim)
                        If Not String.IsNullOrEmpty(mFolioxUUID) Then
                            .NumReferencia = mFolioxUUID
                        Else
                            .NumReferencia = rowFactura("NumDocumento")
                        End If
                    Else
                        .NumReferencia = rowFactura("NumDocumento")
                    End If
                    .ReferPoliza = String.Empty
                    .MesProceso = Month(rowFactura("Fecha"))
                    .AnioProceso = Year(rowFactura("Fecha"))
                    .UUIDxml = rowFactura("UUIDxml").ToString.Trim
                End With
                mPolInfoColection.Add(PolizaSaldoInfo)

            End If
            Return mPolInfoColection
        Catch ex As Exception
            ' Every failure is reported with this prefix followed by the original message.
            Throw New Exception(String.Format("Error al Generar Movimientos de la NC en el Árbol de Contabilidad, {0}", ex.Message))
        End Try

    End Function


End Class

End Namespace
