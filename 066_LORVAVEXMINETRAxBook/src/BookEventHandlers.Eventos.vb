' Shared event handlers that take a late-bound eBook form or edit object, read its header document
' id and named values through Params, and then query or update the database through SqlHelper with
' the configured connection strings. Because the argument is typed Object, every member such as
' Header, Params or fgSeriesComplete is resolved at run time, and a missing member raises an
' exception. Each handler catches its own exceptions and shows them in a MessageBox instead of
' passing them on. For the Boolean handlers, that means an error falls through to the default
' False. The two purchase-order handlers share the same gate: both run SP_Farma_GetPerUserCancel
' and act only when its first row has a non-blank Pedido.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.ABCP.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.ABCP.BusinessLayer

Partial Public Class BookEventHandlers

    ''' <summary>
    ''' Sends an attendance confirmation email for the event in the header, but only when the form
    ''' status is Procesado and the state stored for that event's attendance rows is not already
    ''' Procesado.
    ''' </summary>
    Public Shared Function SendTicketsEmail(ByVal eBookForm As Object) As Boolean
        Try
            If eBookForm IsNot Nothing Then
                With eBookForm
                    If .Header.txtIdDoc.Text <> String.Empty Then
                        ' The status comes from parameter Estado_miEstatico; the numeric keys 1007
                        ' to 1010 are read by key as they stand and are used below for the
                        ' subject, the recipients and the body.
                        Dim tipo As String = .Params.GetValue("Estado_miEstatico")
                        Dim subject As String = .Params.GetValue("1007")
                        Dim copy As String = .Params.GetValue("1008")

                        Dim lparameters As String = .Params.GetValue("1010")
                        Dim body As String = .Params.GetValue("1009")
                        Dim iEvento As Integer

                        If String.Compare(tipo, "Procesado", True) = 0 Then
                            ' Val reads only the leading number, so "42abc" gives 42 and "abc"
                            ' gives 0; a result of 0 skips the whole send.
                            iEvento = CInt(Val(.Header.txtIdDoc.Text))
                            ' ExecuteScalar returns only the first state found, and an empty
                            ' result compares unequal to Procesado. The state check uses
                            ' SystemConnectionString, while the attendance data below is read with
                            ' EstuderConnectionString.
                            If iEvento > 0 AndAlso String.Compare(CStr(SqlHelper.ExecuteScalar(String.Format("select Estado from TB_Estados where IdEstado in ( select IdEstado from TB_Asistencias_Eventos Asistentes where Asistentes.IdEvento= {0})", iEvento), Global.LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString)), "Procesado", True) <> 0 Then
                                Dim dt As DataTable
                                Dim dr As DataRow
                                dt = SqlHelper.ExecuteDatatable(String.Format("SELECT TB_Asistencias_Eventos.*, TB_Eventos.Nombre, TB_Eventos.Fecha,TB_Eventos.Horario, TB_Estados.Estado FROM TB_Asistencias_Eventos INNER JOIN  TB_Eventos ON TB_Asistencias_Eventos.IdEvento = TB_Eventos.IdEvento INNER JOIN TB_Estados ON TB_Asistencias_Eventos.IdEstado = TB_Estados.IdEstado WHERE TB_Asistencias_Eventos.IdEvento = {0}", iEvento), Global.LORVAVEX.EVRERA.[GLOBAL].CONFIG.EstuderConnectionString)
                                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                                    ' Only the first joined row is used, so its Correo,
                                    ' TipoCorreo, CuentaSalida and PasswordTemporal columns supply
                                    ' the sending account for the whole message.
                                    dr = dt.Rows(0)
                                    Dim asunto As String = String.Format("Confirmación de Asistencia, evento {0} en {1} el día {2} con este horario {3}", iEvento, subject, lparameters, copy)
                                    Dim body_ As String = String.Format("La asistencia ha sido verificada favor de imprimir la ficha desde el apartado de verificación para que se completen algunos datos necesarios y al momento del ingreso entregar la ficha con el resto de  documentos solicitados." & vbCrLf & _
                                    "Revisión de dtos. por el área de contraloria académica", iEvento)
                                    Dim drTO() As String
                                    drTO = body.Split(CType(";", Char))
                                    CLS_Email.SendEmailMessage(CStr(dr("Correo")), CInt(dr("TipoCorreo")), CStr(dr("CuentaSalida")), CStr(dr("PasswordTemporal")), CStr(dr("CuentaSalida")), "NetCredential", drTO, body_, asunto)
                                End If

                            End If
                        End If
                    End If
                End With
            End If

            ' True is returned whether or not a mail was sent; only an exception leaves the
            ' default False.
            Return True
        Catch ex As Exception
            MessageBox.Show("Error en evento SendTicketsEmail " & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Runs only while the header id is still empty. If a matching period record exists for the
    ''' folio, it calls UpdateFol on CLS_MatriculaBAL for that folio.
    ''' </summary>
    Public Shared Function UpdateMatriculaFol(ByVal eBookEdit As Object, ByVal InParameters As String, ByVal OutParameters As String) As Boolean

        Try
            Dim lparams As Hashtable
            With eBookEdit
                If .Header.txtIdDoc.Text = String.Empty Then
                    lparams = New Hashtable
                    ' ParseSearchTerms turns InParameters into a Hashtable; its "Id Periodo" entry
                    ' names the parameter whose value is the folio key.
                    lparams = ParseSearchTerms(InParameters)
                    ' A missing "Id Periodo" key makes Item return Nothing, so ToString throws and
                    ' the catch block reports it.
                    Dim IdPeriod As String = lparams.Item("Id Periodo").ToString
                    Dim strFol As String = .Params.GetValue(IdPeriod)
                    If Not lparams Is Nothing AndAlso lparams.Count <> 0 Then
                        Dim cMatricula As CLS_MatriculaBAL = New CLS_MatriculaBAL
                        Dim iFolio As Integer

                        ' Only a positive folio from GetFolio goes on to the period check.
                        iFolio = CType(cMatricula.GetFolio(strFol), Integer)

                        If iFolio > 0 Then
                            ' OutParameters is parsed in the same way, and its "Id Periodo" value
                            ' is later converted with CLng and used as the iddoc filter.
                            lparams = ParseSearchTerms(OutParameters)
                            If Not lparams Is Nothing AndAlso lparams.Count <> 0 Then
                                IdPeriod = CType(lparams.Item("Id Periodo"), String)
                                Dim iperiodDeId As Integer = CType(.IdPeriodComplete, Integer)
                                Dim nPeriod As String
                                Dim cBook As CLS_Book = New CLS_Book
                                nPeriod = String.Empty
                                ' The period name is the Name of the book whose id is
                                ' IdPeriodComplete.
                                nPeriod = CType(cBook.GetBook(iperiodDeId).Name, String)
                                ' The per-period folio is taken from the first row of the
                                ' fgSeriesComplete grid's data source.
                                Dim iFolioByPeriod As Integer = CType(.fgSeriesComplete.DataSource.Rows(0)("Folio"), Integer)

                                ' Apostrophes in the period name are doubled before it goes into
                                ' the SQL text, so "O'Neil" becomes "O''Neil". UpdateFol runs only
                                ' when the count is at least one.
                                If CType(SqlHelper.ExecuteScalar(String.Format("select COUNT(*) from TB_Matricula_Periodos where nombreperiodo = '{0}' AND folio={1} AND Folio_By_Periodo= {2} and iddoc= {3}", Replace(nPeriod, "'", "''"), iFolio, iFolioByPeriod, CLng(IdPeriod)), Global.LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString), Integer) > 0 Then
                                    cMatricula.UpdateFol(strFol)
                                End If

                            End If
                        End If
                    End If
                End If
            End With
            Return True

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Function
    ''' <summary>
    ''' Copies the header fields of the fiscal document in the form into its VW_Cab_Factura row.
    ''' When the document has a positive IdDocCorrectivo, the same fields are also copied into that
    ''' document's row.
    ''' </summary>
    Public Shared Function UpdateChildrenEvent(ByVal eBookEdit As Object) As Boolean
        Try
            With eBookEdit
                If .Header.txtIdDoc.Text <> String.Empty Then
                    Dim bookinfo As CLS_BookInfo = New CLS_Book().GetBook("Documentos Fiscales")
                    Dim bookdoc As CLS_Book_Document = New CLS_Book_Document(bookinfo)
                    ' CInt throws on a non-numeric header id, and the catch block reports it;
                    ' dtEnc is then checked to see whether the document loaded.
                    bookdoc.SetNumDocto(CInt(.Header.txtIdDoc.Text))
                    If Not bookdoc.dtEnc Is Nothing AndAlso bookdoc.dtEnc.Rows.Count > 0 Then
                        Dim dataset As CLS_BookDataset
                        Dim template_field As CLS_Template_Fields
                        Dim colFields As CLS_Template_Field_Collection
                        ' The book's template fields decide which columns are copied, so a column
                        ' that is not in the template is left unchanged.
                        colFields = CLS_Template_Field_Collection.getTemplateFields(bookinfo.Id, "Documentos Fiscales")

                        dataset = New CLS_BookDataset("Documentos Fiscales", String.Format("SELECT * FROM VW_Cab_Factura where IdDoc={0}", CInt(.Header.txtIdDoc.Text)))
                        If Not dataset.HeaderTable Is Nothing AndAlso dataset.HeaderTable.Rows.Count > 0 Then
                            For Each row As DataRow In dataset.HeaderTable.Rows
                                For Each template_field In colFields
                                    ' IdDoc, Tipo_Documento and IdDocCorrectivo are skipped in a
                                    ' case-insensitive compare, so each target row keeps its own
                                    ' identity and its link to the corrective document.
                                    If String.Compare(template_field.FieldName, "IdDoc", True) <> 0 AndAlso String.Compare(template_field.FieldName, "Tipo_Documento", True) <> 0 AndAlso String.Compare(template_field.FieldName, "IdDocCorrectivo", True) <> 0 Then
                                        ' Every target row takes its values from the first dtEnc
                                        ' row, and a template field missing from either table
                                        ' throws.
                                        row.Item(template_field.FieldName) = bookdoc.dtEnc.Rows(0).Item(template_field.FieldName)
                                    End If
                                Next
                            Next
                            ' Update writes the changed view rows back; without it the copied
                            ' values stay only in memory.
                            dataset.Update()
                        End If
                        ' The checks are ordered so that CType runs only on a non-null numeric
                        ' value. For example, DBNull or "abc" skip the block, and 0 also skips it.
                        If Not IsDBNull(bookdoc.dtEnc.Rows(0).Item("IdDocCorrectivo")) AndAlso IsNumeric(bookdoc.dtEnc.Rows(0).Item("IdDocCorrectivo")) AndAlso CType(bookdoc.dtEnc.Rows(0).Item("IdDocCorrectivo"), Integer) > 0 Then
                            ' Loads the corrective document's row by its id, and the loop below
                            ' repeats the same field copy into it.
                            dataset = New CLS_BookDataset("Documentos Fiscales", String.Format("SELECT * FROM VW_Cab_Factura where IdDoc={0}", bookdoc.dtEnc.Rows(0).Item("IdDocCorrectivo"), CInt(.Header.txtIdDoc.Text)))
                            If Not dataset.HeaderTable Is Nothing AndAlso dataset.HeaderTable.Rows.Count > 0 Then
                                For Each row As DataRow In dataset.HeaderTable.Rows
                                    For Each template_field In colFields
                                        If String.Compare(template_field.FieldName, "IdDoc", True) <> 0 AndAlso String.Compare(template_field.FieldName, "Tipo_Documento", True) <> 0 AndAlso String.Compare(template_field.FieldName, "IdDocCorrectivo", True) <> 0 Then
                                            row.Item(template_field.FieldName) = bookdoc.dtEnc.Rows(0).Item(template_field.FieldName)
                                        End If
                                    Next
                                Next
                                dataset.Update()
                            End If
                        End If
                    End If

                End If

            End With
            Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Function


    'Un evento no debe ser cancelado o confirmado si no tiene permisos en: Agenda General
    Shared Function PuedeConfirmarOCancelarEvento(ByVal eBookEdit As Object) As Boolean
        ' Confirming or cancelling is refused only when the Agenda General system exists and the
        ' first permission flag returned for the current user, job and group is False. Every other
        ' case returns True.
        Try

            Dim estatus As String = eBookEdit.Params.GetValue("Estado_miEstatico")
            ' Statuses other than Confirmado or Cancelado are compared case-insensitively and pass
            ' straight through to True.
            If String.Compare(estatus, "Confirmado", True) = 0 OrElse String.Compare(estatus, "Cancelado", True) = 0 Then
                Dim sis_Agenda As CLS_SystemInfo
                sis_Agenda = New CLS_System().GetEntityObject("Agenda General")
                ' If no system with that name is found, or its Id is 0, no permission check is
                ' made and the change is allowed.
                If Not sis_Agenda Is Nothing AndAlso sis_Agenda.Id > 0 Then

                    'Existe.. pero ¿tiene el permiso sobre Agenda General?
                    Dim ls_PermisosAgendasGenerales As PROCNASA.Classes.CLS_PERMISOS = PROCNASA.Classes.CLS_PERMISOS.GetAllPerms_(sis_Agenda.Id, PROCNASA.[GLOBAL].gUsuario.ID, PROCNASA.[GLOBAL].gUsuario.Puesto, PROCNASA.[GLOBAL].gUsuario.GroupId)

                    ' A Nothing permission set also allows the change; only an explicit False in
                    ' element 0 blocks it.
                    If Not ls_PermisosAgendasGenerales Is Nothing AndAlso Not ls_PermisosAgendasGenerales(0) Then
                        MessageBox.Show("Este usuario no tiene permiso")
                        Return False


                    End If

                End If

            End If
            Return True
        Catch ex As Exception
            ' After an error, the function falls through to the default False, so an error also
            ' blocks the status change.
            MessageBox.Show(String.Format("Error en evento PuedeConfirmarOCancelarEvento; err: {0}", ex.Message))
        End Try
    End Function


    Shared Sub InventariosDeshabilitarClaveArticulo(ByVal eBookForm As Object)
        Try
            ' A Nothing form is ignored, so the call never runs without a form.
            If eBookForm IsNot Nothing Then
                eBookForm.Params.ControlValue("ITEMNMBR_txt", True) 'Desabilitar campo de clave articulo
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("Error en desahbilitar campo; err: {0}", ex.Message))
        End Try


    End Sub

    Shared Sub comprasdeshabilitaoc(ByVal eBookForm As Object)
        Try
            Dim dtpuedecancelar As New DataTable

            ' The stored procedure takes no arguments; the handler reads only the first row's
            ' Pedido column from its result.
            dtpuedecancelar = SqlHelper.ExecuteDatatable("exec [dbo].[SP_Farma_GetPerUserCancel]", Global.LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString)

            Dim estado As String
            Dim cadsalida As String

            Dim iscancel As Boolean = False
            ' ToString on a Nothing parameter value throws and is reported by the catch block.
            estado = eBookForm.Params.GetValue("Estado_miEstatico").ToString.Trim

            If Not dtpuedecancelar Is Nothing AndAlso dtpuedecancelar.Rows.Count > 0 AndAlso Not dtpuedecancelar.Rows(0)("Pedido").ToString.Trim = String.Empty Then
                iscancel = True

            End If

            ' The cancel-purchase procedure runs without arguments whenever cancelling is allowed
            ' and the status is not exactly "Enviado", and this happens even when there is no
            ' order number.
            If iscancel AndAlso (Not estado = "Enviado") Then
                SqlHelper.ExecuteNonQuery("exec [dbo].sp_farma_updatepedido_cancelarcompra", Global.LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString)
            End If

            cadsalida = eBookForm.Params.GetValue("NumOrden_miAuto").ToString.Trim()

            If Not eBookForm Is Nothing AndAlso Not String.IsNullOrEmpty(cadsalida) Then
                ' Passing True for NumOrden_miAuto applies the read-only mode named in the
                ' existing comment.
                eBookForm.Params.ControlValue("NumOrden_miAuto", True) 'Habilitar.. en modo lectura

                If Not cadsalida = String.Empty And iscancel Then
                    Dim escancelcompra As Boolean = False
                    ' Looks up the Opcions value stored for the NumOrden column in book 39, in the
                    ' newest row whose calfijo equals the order number. Apostrophes in the order
                    ' number are doubled.
                    Dim cadsql As String = String.Format("SELECT TOP (1) Opcions, dbo.TB_Book3.IdRegistro, dbo.TB_Book3.IdBook FROM dbo.TB_Book4 INNER JOIN dbo.TB_Book3 ON dbo.TB_Book4.IdParent = dbo.TB_Book3.IdRegistro WHERE     (dbo.TB_Book3.IdBook = 39) AND (dbo.TB_Book4.Colname = N'NumOrden') AND  (dbo.TB_Book3.calfijo = '{0}') ORDER BY dbo.TB_Book3.IdBook DESC", Replace(cadsalida, "'", "''"))
                    Dim dttemp As New DataTable
                    dttemp = SqlHelper.ExecuteDatatable(cadsql, Global.LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString)
                    ' Only an exact, case-sensitive "Cancelada" in the first column marks the
                    ' purchase as already cancelled.
                    If (Not dttemp Is Nothing AndAlso dttemp.Rows.Count > 0) AndAlso dttemp.Rows(0)(0).ToString = "Cancelada" Then
                        escancelcompra = True
                    End If
                    ' The order-cancel procedure gets the order number only when the purchase is
                    ' not already Cancelada and the status is not Enviado, so an order that was
                    ' already cancelled is not sent again.
                    If Not escancelcompra Then
                        If Not estado = "Enviado" Then
                            SqlHelper.ExecuteNonQuery(String.Format("exec [dbo].sp_farma_updatepedido_cancelaroc '{0}'", Replace(cadsalida, "'", "''")), Global.LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString)
                        End If

                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("Error en desahbilitar campo intcancelabooksorden; err: {0}", ex.Message))
        End Try
    End Sub

    Shared Sub inventariosafectaordencompra(ByVal eBookForm As Object)
        Try
            ' Does nothing when the order number is blank. Otherwise it passes the matching book
            ' 39 record id to the inventory procedure under the same Pedido permission gate as
            ' comprasdeshabilitaoc.
            Dim cadsalida As String = eBookForm.Params.GetValue("NumOrden_miAuto").ToString.Trim()
            If Not cadsalida = String.Empty Then
                If Not cadsalida = String.Empty Then
                    Dim dtpuedecancelar As New DataTable
                    Dim lidurlreg As Integer
                    dtpuedecancelar = SqlHelper.ExecuteDatatable("exec [dbo].[SP_Farma_GetPerUserCancel]", Global.LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString)
                    If Not dtpuedecancelar Is Nothing AndAlso dtpuedecancelar.Rows.Count > 0 AndAlso Not dtpuedecancelar.Rows(0)("Pedido").ToString.Trim = String.Empty Then
                        ' isnull covers only a null IdRegistro. When no row matches, ExecuteScalar
                        ' returns Nothing and CInt turns it into 0, so the procedure then receives
                        ' 0.
                        lidurlreg = CInt(SqlHelper.ExecuteScalar(String.Format("select isnull(dbo.TB_Book3.IdRegistro,0)  from dbo.TB_Book3 inner join dbo.TB_Book4 on dbo.TB_Book3.IdRegistro =dbo.TB_Book4.IdParent where idbook = 39 and dbo.TB_Book4.colname ='NumOrden' and opcions ='{0}'", Replace(cadsalida, "'", "''")), Global.LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString))
                        SqlHelper.ExecuteNonQuery(String.Format("exec [dbo].sp_farma_updatepedido_inventarianuevaoc {0}", lidurlreg), Global.LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString)
                    End If
                End If
            End If
        Catch ex As Exception
            ' Errors are shown in a message box and not rethrown, so the caller continues as if
            ' the update had succeeded.
            MessageBox.Show(String.Format("Error en desahbilitar campo intcancelabooksorden; err: {0}", ex.Message))
        End Try
    End Sub

End Class
