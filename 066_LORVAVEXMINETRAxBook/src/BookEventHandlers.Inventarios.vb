' Holds shared helpers for the book form. One group validates the reconciled physical-inventory
' grid. The other group works on the service screen: it locks listed input controls, checks
' applied payments against the payment amount, and sends a ready-to-invoice email. Inventory
' validation reads the cost table name from the license row and walks the grid's bound rows in
' display order. It passes each row position to PintaCamposErroneos and PintaCamposAdvertencias,
' which colour cells and return a count. The form arrives as Object and its members are reached by
' late binding, often through CallByName with names from StringLookup.dc, so a missing member
' surfaces as an exception.
Imports System.Drawing
Imports System.Windows.Forms
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.[GLOBAL]

Partial Public Class BookEventHandlers

#Region " Inventarios "

    ''' <summary>
    ''' Checks one grid row and returns how many cells it highlighted: 0, 1 or 2. The catalogue
    ''' price is looked up by code in the table named by nombreTabla and compared with the row's
    ''' price cell. A second check flags a zero unit price paired with a nonzero difference. Any
    ''' exception shows a message and returns 1, so the caller counts a failed lookup as an error
    ''' row. numFila must be the grid position of the data row the caller read PrecioUnitario and
    ''' Diferencia from.
    ''' </summary>
    Public Shared Function PintaCamposErroneos(code As Object, ByRef grdProductos As DataGridView, ByVal numFila As Integer, ByVal nombreTabla As String, ByVal PrecioUnitario As Double, ByVal Diferencia As Double) As Integer
        Dim iErrorCount As Integer = 0
        'Estilo para resaltar los campos erróneos
        Dim styleMismatch As New DataGridViewCellStyle()
        styleMismatch.BackColor = Color.Yellow
        Dim styleCeroImporte As New DataGridViewCellStyle()
        styleCeroImporte.BackColor = Color.YellowGreen
        Dim styleCeroDiferencia As New DataGridViewCellStyle()
        styleCeroDiferencia.BackColor = Color.Orange
        Dim indexRow As Integer = 0
        Dim byPrecioProducto As Double = 0
        Try
            'Buscar el precio del código en la tabla DB
            Dim oPrecio As Object = SqlHelper.ExecuteScalar(String.Format("SELECT Precio FROM " & nombreTabla & " WHERE " & CLS_BaseConstants.STR_FLD_CODIGO & " = '{0}'", Convert.ToString(code).Replace("'", "''")), CONFIG.SystemConnectionString)
            ' A code that is not found, or a NULL price, leaves byPrecioProducto at 0, so the row
            ' is then flagged whenever its grid price is anything other than 0.
            If oPrecio IsNot Nothing AndAlso Not IsDBNull(oPrecio) Then
                byPrecioProducto = oPrecio.ToString()
            End If

            ' Both sides are rounded to 4 decimals before comparing. For example, a catalogue
            ' price of 12.34567 and a grid price of 12.34574 both become 12.3457 and pass, while a
            ' grid price of 12.3458 is flagged. A DBNull grid price is compared as 0.
            If Math.Round(byPrecioProducto, 4) <> Math.Round(CDbl(If(IsDBNull(grdProductos.Item(constFldPrecio, numFila).Value), 0, grdProductos.Item(constFldPrecio, numFila).Value)), 4) Then
                ' Styles are only ever set here, never reset, so a cell coloured in an earlier run
                ' keeps its colour until something else changes it.
                grdProductos.Item(constFldPrecio, numFila).Style = styleMismatch
                indexRow += 1
            End If

            ' Uses the values passed in by the caller rather than the grid cells. The cell marked
            ' YellowGreen is in the same column the caller read the unit price from.
            If PrecioUnitario = 0 And Diferencia <> 0 Then
                grdProductos.Item(StringLookup.dc(1078664103), numFila).Style = styleCeroImporte
                indexRow += 1
            End If

            iErrorCount = indexRow

        Catch ex As Exception
            MessageBox.Show(String.Format("Ha ocurrido un error de tipo: {0}. Contacte al Administrador del Sistema", ex.Message))
            iErrorCount = 1
        End Try

        Return iErrorCount
    End Function

    ''' <summary>
    ''' Returns 1 when the row's conciliation amount differs from its price cell at 4 decimals,
    ''' highlighting the conciliation cell in orange, and 0 otherwise; an exception shows a message
    ''' and returns 1. Only those two grid cells of row numFila are read.
    ''' </summary>
    Public Shared Function PintaCamposAdvertencias(code As Object, ByRef grdProductos As DataGridView, ByVal numFila As Integer, ByVal nombreTabla As String, ByVal PrecioUnitario As Double) As Integer
        Dim iErrorCount As Integer = 0
        'Estilo para resaltar los campos erróneos
        Dim styleAdvertencia As New DataGridViewCellStyle()
        styleAdvertencia.BackColor = Color.Orange
        Dim indexRow As Integer = 0
        Try
            ' CDbl on a DBNull value would throw, so both cells are set to 0 first; this changes
            ' the values held in the grid, not only the comparison.
            If IsDBNull(grdProductos.Item(constFldConciliacionImporte, numFila).Value) Then
                grdProductos.Item(constFldConciliacionImporte, numFila).Value = 0
            End If

            If IsDBNull(grdProductos.Item(constFldPrecio, numFila).Value) Then
                grdProductos.Item(constFldPrecio, numFila).Value = 0
            End If

            ' For example, a conciliation amount of 10.5 and a price of 10.50004 both round to
            ' 10.5 and pass, while 10.5001 against 10.5 is flagged.
            If Math.Round(CDbl(grdProductos.Item(constFldConciliacionImporte, numFila).Value), 4) <> Math.Round(CDbl(grdProductos.Item(constFldPrecio, numFila).Value), 4) Then
                grdProductos.Item(constFldConciliacionImporte, numFila).Style = styleAdvertencia
                indexRow += 1
            End If

            iErrorCount = indexRow

        Catch ex As Exception
            MessageBox.Show(String.Format("Ha ocurrido un error de tipo: {0}. Contacte al Administrador del Sistema", ex.Message))
            iErrorCount = 1
        End Try

        Return iErrorCount
    End Function

    ''' <summary>
    ''' Returns True when the grid may be accepted: no row has errors, and either no row has
    ''' warnings or the user answers No to reviewing them. Returns False for a grid of one row or
    ''' fewer, any error row, a Yes answer, or an exception.
    ''' </summary>
    Public Shared Function InventValidInventarioFisico(eBookForm As Object) As Boolean

        Dim iCountErrors As Integer = 0
        Dim iCountAdvertencias As Integer = 0
        Dim currentRow As DataRow
        Dim indexRow As Integer
        Dim dt As New DataTable()
        Dim currentFilter As DataRow()
        Dim contaRow, contaRowAdvertencias As Integer

        Dim grdInventariosConciliados As DataGridView
        Dim nombreTabla As String

        Try

            ' The table queried for catalogue prices comes from the CostType column of the first
            ' license row. An empty result makes Rows(0) throw, which the Catch below turns into
            ' False.
            nombreTabla = SqlHelper.ExecuteDatatable(SELECT_ADM_LICENSE, CONFIG.SystemConnectionString).Rows(0).Item("CostType").ToString().Trim()
            grdInventariosConciliados = eBookForm.grdConciliadoInventariosFisicos

            If grdInventariosConciliados.RowCount <= 1 Then
                MessageBox.Show("No existen productos. Imposible validar")
                Return False
            End If

            'Recuperemos el datatable del grid original de productos
            currentFilter = CType(grdInventariosConciliados.DataSource, DataTable).Select(String.Empty, CType(grdInventariosConciliados.DataSource, DataTable).DefaultView.Sort, DataViewRowState.CurrentRows)
            ' The grid is read by row position, so the order of the current rows from Select must
            ' match the grid's display order. Select uses the grid's current sort so both orders
            ' agree.
            If currentFilter IsNot Nothing AndAlso currentFilter.Length > 0 Then
                contaRow = 0
                contaRowAdvertencias = 0
                ' Each data row is taken to sit at grid position contaRow. Both position counters
                ' advance once per row, so they always hold the same value.
                For Each currentRow In currentFilter

                    Dim strCode As String = currentRow(constFldCodigo).ToString()
                    Dim dPrecioUnitario As Double = 0.0
                    ' A DBNull unit price or difference is passed on as 0, which decides the
                    ' zero-price check in PintaCamposErroneos.
                    If Not IsDBNull(currentRow(StringLookup.dc(1078664103))) Then
                        dPrecioUnitario = currentRow(StringLookup.dc(1078664103))
                    End If

                    Dim dDiferencia As Double = 0
                    If Not IsDBNull(currentRow(constFldDiferencia)) Then
                        dDiferencia = currentRow(constFldDiferencia)
                    End If

                    ' iCountErrors holds only the current row's count, while indexRow counts rows
                    ' with at least one error. A row with both a price mismatch and a zero price
                    ' adds 1, so two such rows give indexRow 2.
                    iCountErrors = PintaCamposErroneos(strCode, grdInventariosConciliados, contaRow, nombreTabla, dPrecioUnitario, dDiferencia)
                    If iCountErrors > 0 Then
                        indexRow += 1
                    End If
                    contaRow = contaRow + 1

                    If PintaCamposAdvertencias(strCode, grdInventariosConciliados, contaRowAdvertencias, nombreTabla, dPrecioUnitario) > 0 Then
                        iCountAdvertencias = iCountAdvertencias + 1
                    End If
                    contaRowAdvertencias = contaRowAdvertencias + 1
                Next
            End If

            ' Errors are checked before warnings, so the price-difference question is asked only
            ' when no row has errors.
            If indexRow > 0 Then
                MsgBox(String.Format("Existen Productos con sintáxis errónea. Por favor revisé la información de la {0}.", CLS_Messages.TX_NUMERO_PARTE), MsgBoxStyle.OkOnly)
                indexRow = 0
                Return False
            End If
            If iCountAdvertencias > 0 Then
                ' Yes means the user wants to review the rows, so validation fails; No accepts the
                ' grid despite the price differences.
                Dim resultQ As Integer = MsgBox(String.Format("Existen Artículos con precios diferentes al de Catálogo. ¿Deseas revisar la información de la {0}?", CLS_Messages.TX_NUMERO_PARTE), MsgBoxStyle.YesNo)
                If resultQ = MsgBoxResult.Yes Then
                    Return False
                Else
                    Return True
                End If
            End If

            'todo correcto. Return true
            Return True

        Catch ex As Exception
            MessageBox.Show(String.Format("Ha ocurrido un error de tipo: {0}. Contacte al Administrador del Sistema", ex.Message))
            Return False
        End Try

    End Function

#Region "Aldevia"
    ''' <summary>
    ''' Disables the listed input controls on the selected tab of a form member, but only when the
    ''' first item of a collection read from the left tab pages holds a FACTORY_SERVICE_COUNT above
    ''' zero. Each failed null check ends the routine without a message; exceptions are reported in
    ''' a message box.
    ''' </summary>
    Public Shared Sub AldeviaDisableServiceControls(eBookForm As Object)
        Try
            If eBookForm IsNot Nothing Then
                If eBookForm.FactoryLeftTabs IsNot Nothing Then
                    If eBookForm.FactoryLeftTabs.TabPages IsNot Nothing Then
                        If CallByName(eBookForm.FactoryLeftTabs.TabPages, StringLookup.dc(1078660223), CallType.Get).Count > 0 Then

                            Dim oControls As Object

                            With eBookForm
                                ' The count must be non-empty, numeric and above zero, so "0" or a
                                ' blank value leaves the controls enabled and "3" disables them.
                                ' The item is fetched again for each test, and every test reads
                                ' index 0.
                                If Not String.IsNullOrEmpty(CallByName(.FactoryLeftTabs.TabPages, StringLookup.dc(1078660223), CallType.Get, 0)(FACTORY_SERVICE_COUNT).ToString().Trim()) AndAlso IsNumeric(CallByName(.FactoryLeftTabs.TabPages, StringLookup.dc(1078660223), CallType.Get, 0)(FACTORY_SERVICE_COUNT)) AndAlso CInt(CallByName(.FactoryLeftTabs.TabPages, StringLookup.dc(1078660223), CallType.Get, 0)(FACTORY_SERVICE_COUNT)) > 0 Then

                                    If CallByName(eBookForm, StringLookup.dc(1078660334), CallType.Get).SelectedTab IsNot Nothing Then

                                        ' Type tests use exact equality, so a class derived from
                                        ' TabControl or Panel matches neither branch and nothing
                                        ' is disabled. For a TabControl each of its tab pages is
                                        ' processed; for a Panel the panel itself is.
                                        If GetType(TabControl).Equals(CallByName(eBookForm, StringLookup.dc(1078660334), CallType.Get).SelectedTab.GetType()) Then

                                            For Each oControls In CType(CallByName(eBookForm, StringLookup.dc(1078660334), CallType.Get).SelectedTab, TabControl).TabPages
                                                SetControlsEnabled(oControls, False)
                                            Next

                                        ElseIf GetType(Panel).Equals(CallByName(eBookForm, StringLookup.dc(1078660334), CallType.Get).SelectedTab.GetType()) Then
                                            SetControlsEnabled(CallByName(eBookForm, StringLookup.dc(1078660334), CallType.Get).SelectedTab, False)
                                        End If
                                    End If
                                End If
                            End With
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("Ocurrió un error al deshabilitar los controles. {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Sets the state of the direct child controls of oControl whose names are in the list below;
    ''' controls nested deeper are not visited. Matching uses the child's name trimmed and
    ''' upper-cased, so a list entry matches only when written in that form.
    ''' </summary>
    Private Shared Sub SetControlsEnabled(ByVal oControl As Object, ByVal bEstado As Boolean)
        Try
            If oControl IsNot Nothing Then
                Dim oDisabledControlas As ArrayList = New ArrayList()
                oDisabledControlas.Add(REF_CONSOLE_CONCEPTO)
                oDisabledControlas.Add(REF_CONSOLE_IMPORTE)
                oDisabledControlas.Add(REF_CONSOLE_IMPORTEORIGINAL)
                oDisabledControlas.Add(REF_CONSOLE_IMPORTE_IVA_INCLUIDO)
                oDisabledControlas.Add(REF_CONSOLE_IVAORIGINAL)

                oDisabledControlas.Add(REF_CONSOLE_DESCRIPCION)
                oDisabledControlas.Add(REF_CONSOLE_CANTIDAD)
                oDisabledControlas.Add(REF_CONSOLE_PRECIO_UNITARIO)

                oDisabledControlas.Add(REF_CONSOLE_WEBPRICEADJ)
                oDisabledControlas.Add(REF_CONSOLE_WEBLBORIGINAL)

                oDisabledControlas.Add(REF_CONSOLE_ESTATUS)
                oDisabledControlas.Add(REF_CONSOLE_USOCFDI)
                oDisabledControlas.Add(REF_CONSOLE_CODIGOSATUND)
                oDisabledControlas.Add(REF_CONSOLE_CODIGOSATID)
                oDisabledControlas.Add(REF_CONSOLE_TAXCODES)

                For Each control As Object In CType(oControl.Controls, IEnumerable)
                    If oDisabledControlas.Contains(control.Name.ToString().Trim().ToUpper()) Then
                        ' For controls whose type name matches REF_CONSOLE_TXT_CONTROL, ReadOnly
                        ' is set to the opposite of bEstado. The Enabled change below applies to
                        ' every listed control.
                        If control.GetType().Name.Trim().ToUpper() = REF_CONSOLE_TXT_CONTROL Then
                            CallByName(control, StringLookup.dc(1078665013), CallType.Get).ReadOnly = Not bEstado
                        End If
                        CallByName(control, StringLookup.dc(1078664996), CallType.Get).Enabled = bEstado
                    End If
                Next
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("Error {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Compares two values read by key from the same indexed member of the form, rounded to 2
    ''' decimals. For example, 100.004 and 100.00 both give 100.00 and pass, while 100.006 rounds to
    ''' 100.01 and fails. A Nothing form returns True. There is no Try block, so a missing member or
    ''' a non-numeric value throws to the caller.
    ''' </summary>
    Public Shared Function ValidarImporteContraPagos(eBookForm As Object) As Boolean
        If eBookForm IsNot Nothing Then

            Dim importeTotal As Double = CType(CallByName(CallByName(eBookForm, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078664860), CallType.Get, APPLIED_PAYMENT_TOTAL_PAY), Double)
            Dim totaltaplicado As Double = CType(CallByName(CallByName(eBookForm, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078664860), CallType.Get, APPLIED_PAYMENT_TOTAL), Double)

            If Math.Round(importeTotal, 2) <> Math.Round(totaltaplicado, 2) Then
                MessageBox.Show("El proyecto no puede marcarse como terminado. Debido a que el importe total de la relación de pagos aplicados no concilian con el importe del pago")
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Sends the email only when every test passes in order. The folio read from the form is
    ''' non-empty, and the payment format equals CLAVE_DE_PAGO_PPD. The folio must give a positive
    ''' number, and its stored ClaveDocumentoEFirma must differ from CLAVE_DE_PAGO_PPD. The invoice
    ''' status must equal ESTATUS_FACTURADA, and a mail configuration row must exist. Returns True
    ''' whenever no exception occurs, even if nothing was sent, and False only after an exception.
    ''' </summary>
    Public Shared Function SendProjectFinishedEmail(eBookForm As Object) As Boolean
        Try
            If eBookForm IsNot Nothing Then

                If CallByName(CallByName(CallByName(eBookForm, StringLookup.dc(1078660741), CallType.Get), StringLookup.dc(1078660789), CallType.Get), StringLookup.dc(1078660776), CallType.Get) <> String.Empty Then

                    Dim strPaymentMethod As String = CType(CallByName(CallByName(eBookForm, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, FLD_PAYMENT_FORMAT), String)
                    Dim strFactura As String = CType(CallByName(CallByName(eBookForm, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, FLD_INVOICE), String)
                    Dim strNombreEmpresa As String = CType(CallByName(CallByName(eBookForm, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, FLD_COMPANY_NAME), String)
                    Dim strEstatusFactura As String = CType(CallByName(CallByName(eBookForm, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, FLD_STATUS_FACTURA), String)

                    If String.Compare(strPaymentMethod, CLAVE_DE_PAGO_PPD, True) = 0 Then

                        Dim iClaveEFirma As Object
                        ' Val reads leading digits, so "125" gives 125 and "abc" gives 0; a result
                        ' of 0 or less skips the email.
                        Dim iClaveFactura As Integer = CType(Val(CallByName(CallByName(CallByName(eBookForm, StringLookup.dc(1078660741), CallType.Get), StringLookup.dc(1078660789), CallType.Get), StringLookup.dc(1078660776), CallType.Get)), Integer)

                        If iClaveFactura > 0 Then
                            iClaveEFirma = SqlHelper.ExecuteScalar(String.Format("SELECT ClaveDocumentoEFirma FROM GVA87 WHERE CveFolio = {0}", iClaveFactura), CONFIG.SystemConnectionString)

                            ' Convert.ToString turns a DBNull or Nothing result into an empty
                            ' string, so a folio with no stored value is compared as an empty
                            ' string.
                            If String.Compare(Convert.ToString(iClaveEFirma), CLAVE_DE_PAGO_PPD, True) <> 0 Then

                                If String.Compare(strEstatusFactura, ESTATUS_FACTURADA, True) = 0 Then

                                    ' Mail settings come from the first row read through
                                    ' EstuderConnectionString, not the system connection used
                                    ' elsewhere. The account in MAIL_USER serves as both the login
                                    ' and the sender.
                                    Dim dtConfigEmail As DataTable = SqlHelper.ExecuteDatatable(SELECT_ADM_MAIL, CONFIG.EstuderConnectionString)

                                    If dtConfigEmail IsNot Nothing AndAlso dtConfigEmail.Rows.Count > 0 Then

                                        Dim oConfiguracionRowMail As DataRow

                                        oConfiguracionRowMail = dtConfigEmail.Rows(0)
                                        Dim strMensaje As String = String.Format("Hola, el proyecto de la empresa {0} con # de Folio {1} se encuentra con la siguiente relación de pagos aplicados y ya puede ser facturado: </Br>{2}", strNombreEmpresa, iClaveFactura, strFactura)
                                        Dim strAsunto As String = String.Format("Proyecto Listo para Generar Factura del # {0}", iClaveFactura)

                                        Dim arrCopias As String() = {"copia1@correo.example", "copia2@correo.example"}
                                        CLS_Email.SendEmailMessage(CType(oConfiguracionRowMail(MAIL_HOST), String), CInt(oConfiguracionRowMail(MAIL_PORT)), CType(oConfiguracionRowMail(MAIL_USER), String), CType(oConfiguracionRowMail(MAIL_PASSWORD), String), CType(oConfiguracionRowMail(MAIL_USER), String), StringLookup.dc(1078661298), arrCopias, strAsunto, strMensaje)
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            Return True
        Catch ex As Exception
            MessageBox.Show(String.Format("Se ha producido un error al Enviar el correo de proyecto listo para facturar. {0}", ex.Message))
        End Try
        Return False
    End Function
#End Region

#End Region


End Class
