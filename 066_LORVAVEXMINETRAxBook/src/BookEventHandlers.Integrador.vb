' Shared handlers that validate or adjust a book form passed in as a late-bound Object, reading
' its controls through Batches.GetControlValue. Credit-note validation runs a chain of three
' queries, where each result names the table for the next query, and compares the entered folio
' with the stored limit. The folio check and comprasDeshabilitaControles work on the current rows
' of the DataTable bound to DetailGrid. The Integrador methods parse InParameters with
' ParseFilterString into a field list (KEY_CAMPO) and a value list (KEY_VALORES_CAMPO), build a
' one-field condition from them, and disable ItemsBook or show and hide detail controls when it
' holds.
Imports LORVAVEX.EVRERA.GLOBAL
Imports LORVAVEX.EVRERA.UTILITIES
Imports LORVAVEX.MINETRA.LOGIC
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Imports System.Xml.Serialization
Imports LORVAVEX.EVRERA.DataAccess.DataContainer
Imports Microsoft.Win32

Partial Public Class BookEventHandlers


    ''' <summary>
    ''' Validates only when txtNotaCredito is numeric and a series is chosen, and returns True
    ''' otherwise. Any exception, such as a lookup query that returns no rows so Rows(0) fails,
    ''' lands in the empty Catch. The function then ends without a Return and yields False with no
    ''' message.
    ''' </summary>
    Public Shared Function GarberexValidaNotaCredito(ByVal eBookForm As Object) As Boolean
        Dim IsValid As Boolean
        Try

            IsValid = True
            ' These reads happen before the Nothing check below, so a Nothing form already fails
            ' here and gives False through the empty Catch.
            Dim strSerie As String = eBookForm.Batches.GetControlValue("cbSerieNotaCredito").ToString.Trim
            Dim strCredito As String = eBookForm.Batches.GetControlValue("txtNotaCredito").ToString.Trim
            Dim dtSerieDatosGenerales2 As DataTable
            Dim strAbono As String = eBookForm.Batches.GetControlValue("Folio").ToString.Trim

            If eBookForm IsNot Nothing AndAlso (IsNumeric(strCredito) And (strSerie <> String.Empty)) Then

                Dim dtSerieDatosGenerales As DataTable
                ' The Descripcion of the single 'Grupo-Serie' row in ctServices is used as the
                ' name of the table queried next. If that row is missing, Rows(0) throws.
                dtSerieDatosGenerales = SqlHelper.ExecuteDatatable("SELECT  ctServiceID, Descripcion FROM ctServices " & _
                                                                 "WHERE     (ctServiceID = 'Grupo-Serie')", LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)

                ' Looks up the chosen series in the table named above; that row's Descripcion
                ' names the table holding individual credit notes. Single quotes in the series are
                ' doubled, so O'B is sent as O''B.
                dtSerieDatosGenerales2 = SqlHelper.ExecuteDatatable(String.Format("SELECT  ServiceID, Descripcion, ISNULL(Abono, 0) AS Abono FROM {0} " & _
                                                                        "WHERE     (ServiceID = '{1}')", dtSerieDatosGenerales.Rows(0).Item("Descripcion").ToString, strSerie.Replace("'", "''")), LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)

                Dim dtSerieDatosEspecificos As DataTable
                ' Selects the note matching both series and credit number; its Folio column is the
                ' upper limit for the folio typed on the form.
                dtSerieDatosEspecificos = SqlHelper.ExecuteDatatable(String.Format("SELECT  ServiceID, Descripcion, Folio, Folio2 FROM {0} " & _
                                                                        "WHERE     (ServiceID = '{1}') AND (Descripcion = '{2}')", dtSerieDatosGenerales2.Rows(0).Item("Descripcion").ToString, strSerie.Replace("'", "''"), strCredito.Replace("'", "''")), LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)

                ' Fails when the form's Folio is greater than the stored Folio. In that case a
                ' message names the series, the credit and the limit, and the method returns
                ' False.
                If (strAbono > dtSerieDatosEspecificos.Rows(0).Item("Folio")) Then
                    IsValid = False
                    MessageBox.Show(String.Format("Error alguno de los Creditos con la Serie:{0} Credito:{1} es Mayor a {2}", strSerie, strCredito, dtSerieDatosEspecificos.Rows(0).Item("Folio").ToString))
                End If
            End If
            Return IsValid
        Catch
        End Try
    End Function


    ''' <summary>
    ''' Makes two passes over the grid rows. The first pass runs on every call and zeroes cantidad
    ''' and clears PagoConTarjeta on any row without a voucher number. Only when
    ''' Variables_TipoFactura is blank does the second pass reject the form if any row still lacks a
    ''' voucher number.
    ''' </summary>
    Public Shared Function GarberexValidaFolioFactura(ByVal eBookForm As Object) As Boolean
        Try
            ' An empty filter with CurrentRows returns every row not deleted, in table order.
            Dim lstRowsBook As DataRow() = CType(CType(eBookForm.DetailGrid, System.Windows.Forms.DataGridView).DataSource, DataTable).Select(String.Empty, "", DataViewRowState.CurrentRows)

            Dim strWktnumerofolio As String
            If lstRowsBook IsNot Nothing AndAlso lstRowsBook.Length > 0 Then
                For Each itRowGarantia As DataRow In lstRowsBook
                    Try
                        ' A missing column or a null cell ends in the Catch and counts as no
                        ' voucher number.
                        strWktnumerofolio = itRowGarantia("WktNumeroVoucher")
                    Catch ex As Exception
                        strWktnumerofolio = String.Empty
                    End Try
                    If strWktnumerofolio = String.Empty Then
                        itRowGarantia("cantidad") = 0
                        itRowGarantia("PagoConTarjeta") = String.Empty
                    End If
                Next
            End If
            ' A non-blank invoice type skips the voucher requirement, but the clearing done above
            ' is kept.
            If Not String.IsNullOrEmpty(eBookForm.Batches.GetControlValue("Variables_TipoFactura").ToString.Trim) Then
                Return True
            End If

            If lstRowsBook IsNot Nothing AndAlso lstRowsBook.Length > 0 Then
                For Each itRowGarantia As DataRow In lstRowsBook
                    Try
                        strWktnumerofolio = itRowGarantia("WktNumeroVoucher")
                    Catch ex As Exception
                        strWktnumerofolio = String.Empty
                    End Try
                    If strWktnumerofolio = String.Empty Then
                        MessageBox.Show("Favor de Ingresar el Numero empezando por el 1... de Folio de Tarjeta I.F/P.G.N/Garberex/Trans./Crédito u otras Tarjetas")
                        Return False
                    End If
                Next
            End If
            Return True
        Catch ex As Exception
            ' After the message the function ends without a Return, so the caller receives False.
            MsgBox(String.Format("Error al intentar Validar Folio de la Factura, Error: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Chooses one of three branches. If Variables_TipoSistema is "DependeApControl", the series
    ''' group and ItemsBook are disabled. Otherwise, if Variables_TipoSistemaAP is
    ''' "DependeApControl", the batch enters edit and new mode with ItemsBook enabled. Otherwise the
    ''' grid rows get default TotalAmountId values.
    ''' </summary>
    Public Shared Sub comprasDeshabilitaControles(ByVal eBookForm As Object)
        Try


            Dim tsBook As String = eBookForm.Batches.GetControlValue("Variables_TipoSistema").ToString.Trim


            If eBookForm IsNot Nothing AndAlso tsBook = "DependeApControl" Then
                With eBookForm
                    .Batches.SuspendLayout()
                    .gbSerie.Enabled = False
                    .ItemsBook.Enabled = False
                End With
            Else
                Dim tsBookAp As String = eBookForm.Batches.GetControlValue("Variables_TipoSistemaAP").ToString.Trim
                If eBookForm IsNot Nothing AndAlso tsBookAp = "DependeApControl" Then
                    With eBookForm
                        .Batches.SetEditMode(True)
                        .gbSerie.Enabled = False
                        .ItemsBook.Enabled = True
                        .Batches.SetNewMode(True)
                        .Batches.SetControlEnabled("ControlName", False)
                    End With
                Else

                    ' Sums TotalAmountId over all current rows; a value that CInt cannot convert
                    ' adds 0 through the Catch.
                    Dim lstRowsBook As DataRow() = CType(CType(eBookForm.DetailGrid, System.Windows.Forms.DataGridView).DataSource, DataTable).Select(String.Empty, "", DataViewRowState.CurrentRows)
                    Dim InTotalId As Integer = 0
                    Dim cantidadControl As Integer
                    If lstRowsBook IsNot Nothing AndAlso lstRowsBook.Length > 0 Then
                        For Each itRowGarantia As DataRow In lstRowsBook
                            Try
                                InTotalId += CInt(itRowGarantia("TotalAmountId"))
                            Catch ex As Exception
                                InTotalId += 0
                            End Try
                        Next
                        ' Values are copied only when the sum is zero. For example, rows with
                        ' TotalAmountId null and null and LocalControlID 7 and 8 end with
                        ' TotalAmountId 7 and 8. Rows with 5 and -5 also sum to zero and are
                        ' overwritten, while a single nonzero total leaves every row unchanged.
                        If InTotalId = 0 Then
                            cantidadControl = 0
                            For Each itRowGarantia As DataRow In lstRowsBook
                                ' A LocalControlID that cannot convert to Integer throws to the
                                ' outer Catch, leaving earlier rows already updated and later rows
                                ' untouched.
                                cantidadControl = itRowGarantia("LocalControlID")
                                itRowGarantia("TotalAmountId") = cantidadControl
                            Next
                        End If

                    End If
                End If

            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("Error al Deshabiliar los Campos: {0} ", ex.Message))
        End Try


    End Sub

    ''' <summary>
    ''' Reads the invoice type through CurrentBook.Batches rather than the form's own Batches. A
    ''' blank type is treated as TsValueFacturaServTot, so only an explicit TsValueFacturaNormal
    ''' disables ItemsBook. Nothing here re-enables it.
    ''' </summary>
    Public Shared Sub deshabilitaGrabarIntegrador(ByVal eBookForm As Object)
        Try
            If eBookForm IsNot Nothing AndAlso eBookForm.CurrentBook.Batches IsNot Nothing Then
                Dim tsBook As String = eBookForm.CurrentBook.Batches.GetControlValue("Variables_TipoFactura").ToString.Trim
                If String.IsNullOrEmpty(tsBook) Then
                    tsBook = CommonConstantBooks.TsValueFacturaServTot
                End If
                If tsBook = CommonConstantBooks.TsValueFacturaNormal Then
                    eBookForm.ItemsBook.Enabled = False
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("Error al Deshabiliar el Grabar: {0} ", ex.Message))
        End Try
    End Sub
    ''' <summary>
    ''' Reads its condition from InParameters: the first KEY_CAMPO entry is the control to test, the
    ''' first KEY_VALORES_CAMPO entry is the operator and the second is the value to compare with.
    ''' The method runs only for a form whose runtime type is named BookForm. When the condition
    ''' holds, ItemsBook is disabled; when it does not hold, nothing changes.
    ''' </summary>
    Public Shared Sub IntegradorDeshabilitarGuardar(ByVal eBookForm As Object, ByVal InParameters As String)

        Try
            If eBookForm IsNot Nothing AndAlso eBookForm.GetType.Name = "BookForm" AndAlso eBookForm.CurrentBook.Batches IsNot Nothing Then

                ' Se traspasan los parametros a una tabla hash
                Dim tbParam As Hashtable = ParseFilterString(InParameters)

                ' Se declaran y crean las listas para los registros obtenidos
                Dim lstcampo As New List(Of String)
                Dim lstValues As New List(Of String)
                Dim strCampo As String
                Dim valorCampo As String
                Dim valorCondicion As String
                Dim condicion As String
                Dim CoincideCondicion As Boolean
                If Not tbParam Is Nothing Then
                    lstcampo = tbParam.Item(KEY_CAMPO)
                    lstValues = tbParam.Item(KEY_VALORES_CAMPO)
                    ' At least one field and two values are required. If ParseFilterString returns
                    ' a table without one of the keys, Item yields Nothing, Count throws, and the
                    ' outer Catch shows the error.
                    If lstcampo.Count <= 0 OrElse lstValues.Count <= 1 Then
                        MessageBox.Show("No se Definieron Campos o Valores" & vbCrLf & _
                                        "Verifica la Configuracion de la Propiedad Integrador ", _
                                        "Integrador",
                                        MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    Else
                        strCampo = lstcampo(0)
                        condicion = lstValues(0)
                        valorCondicion = lstValues(1)
                    End If
                Else
                    MessageBox.Show("No se Definieron los Campos y sus Valores" & vbCrLf & _
                                    "Verifica la Configuracion de la Propiedad Integrador ", _
                                    "Integrador",
                                    MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                If Not String.IsNullOrEmpty(strCampo) AndAlso Not String.IsNullOrEmpty(condicion) AndAlso _
                    Not String.IsNullOrEmpty(valorCondicion) Then
                    valorCampo = eBookForm.CurrentBook.Batches.GetControlValue(strCampo).ToString.Trim
                    CoincideCondicion = False
                    ' All operators compare the trimmed control value as text, not as numbers. For
                    ' example, "9" > "10" is True because '9' sorts after '1'.
                    Select Case condicion
                        Case "="
                            CoincideCondicion = (valorCampo = valorCondicion)
                        Case "<>"
                            CoincideCondicion = (valorCampo <> valorCondicion)
                        Case ">="
                            CoincideCondicion = (valorCampo >= valorCondicion)
                        Case "<="
                            CoincideCondicion = (valorCampo <= valorCondicion)
                        Case ">"
                            CoincideCondicion = (valorCampo > valorCondicion)
                        Case "<"
                            CoincideCondicion = (valorCampo < valorCondicion)
                        ' An unknown operator only warns; CoincideCondicion stays False, so
                        ' ItemsBook keeps its state.
                        Case Else
                            MessageBox.Show("No se Definio la Condicion" & vbCrLf & _
                                            "Verifica el Campo de Condicion de la Propiedad Integrador ", _
                                            "Integrador",
                                            MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End Select
                    If CoincideCondicion Then
                        eBookForm.ItemsBook.Enabled = False
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("Error al Deshabiliar el Grabar: {0} ", ex.Message), "Integrador", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same parameter layout as IntegradorDeshabilitarGuardar, except that KEY_CAMPO
    ''' entries after the first name the detail controls to change. When the condition holds, each
    ''' named control gets the Visible passed by the caller. A false condition leaves all visibility
    ''' untouched, so showing and hiding need separate calls with opposite Visible values.
    ''' </summary>
    Public Shared Sub IntegradorOcultarMostrarCamposConCondicion(ByVal eBookForm As Object, ByVal InParameters As String, ByVal Visible As Boolean)
        Try
            If eBookForm IsNot Nothing AndAlso eBookForm.GetType.Name = "BookForm" AndAlso eBookForm.CurrentBook.Batches IsNot Nothing Then

                ' Se traspasan los parametros a una tabla hash
                Dim tbParam As Hashtable = ParseFilterString(InParameters)

                ' Se declaran y crean las listas para los registros obtenidos
                Dim lstcampos As New List(Of String)
                Dim lstcondicion As New List(Of String)
                Dim strCampoCondicion As String
                Dim strValorCampo As String
                Dim valorCampo As String
                Dim condicion As String
                Dim CoincideCondicion As Boolean
                If Not tbParam Is Nothing Then
                    lstcampos = tbParam.Item(KEY_CAMPO)
                    lstcondicion = tbParam.Item(KEY_VALORES_CAMPO)

                    If lstcampos.Count <= 0 OrElse lstcondicion.Count <= 1 Then
                        MessageBox.Show("No se Definieron Campos o Valores" & vbCrLf & _
                                        "Verifica la Configuracion de la Propiedad Integrador ", _
                                        "Integrador",
                                        MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    Else
                        strCampoCondicion = lstcampos(0)
                        condicion = lstcondicion(0)
                        strValorCampo = lstcondicion(1)
                    End If
                Else
                    MessageBox.Show("No se Definieron los Campos y sus Valores" & vbCrLf & _
                                    "Verifica la Configuracion de la Propiedad Integrador ", _
                                    "Integrador",
                                    MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If


                ' Unlike the save handler, this method does not test the operator for emptiness.
                ' An empty operator reaches Case Else, warns, and changes nothing.
                If Not String.IsNullOrEmpty(strCampoCondicion) AndAlso Not String.IsNullOrEmpty(strValorCampo) Then
                    ' Se obtiene el valor del campo a evaluar 
                    valorCampo = eBookForm.CurrentBook.Batches.GetControlValue(strCampoCondicion).ToString.Trim
                    CoincideCondicion = False
                    Select Case condicion
                        Case "="
                            CoincideCondicion = (valorCampo = strValorCampo)
                        Case "<>"
                            CoincideCondicion = (valorCampo <> strValorCampo)
                        Case ">="
                            CoincideCondicion = (valorCampo >= strValorCampo)
                        Case "<="
                            CoincideCondicion = (valorCampo <= strValorCampo)
                        Case ">"
                            CoincideCondicion = (valorCampo > strValorCampo)
                        Case "<"
                            CoincideCondicion = (valorCampo < strValorCampo)
                        Case Else
                            MessageBox.Show("No se Definio la Condicion" & vbCrLf & _
                                            "Verifica el Campo de Condicion de la Propiedad Integrador ", _
                                            "Integrador",
                                            MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End Select
                    If CoincideCondicion Then
                        Dim bandera As Boolean
                        bandera = True
                        ' The bandera flag skips the first entry, which is the condition field
                        ' itself. For example, fields TipoPago, txtTarjeta, txtBanco with values
                        ' "=" and TARJETA set Visible on txtTarjeta and txtBanco when TipoPago
                        ' equals TARJETA.
                        For Each campoCondicion As String In lstcampos
                            If bandera Then
                                bandera = False
                            Else
                                ' Controls are looked up by name only inside the first child of
                                ' CurrentBook.Detalle. A Detalle with no children throws to the
                                ' Catch, and a name that is not found returns Nothing and is
                                ' skipped.
                                Dim panel As Control = eBookForm.CurrentBook.Detalle.Controls(0)
                                If Not panel Is Nothing Then
                                    Dim ctlCampo As Control
                                    ctlCampo = panel.Controls(campoCondicion)
                                    If Not ctlCampo Is Nothing Then
                                        ctlCampo.Visible = Visible
                                    End If
                                End If
                            End If
                        Next
                    End If

                End If
            End If


        Catch ex As Exception
            MessageBox.Show(String.Format("Error al intentar MostrarCampos: {0} ", ex.Message), _
                                "Integrador", _
                                MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

End Class
