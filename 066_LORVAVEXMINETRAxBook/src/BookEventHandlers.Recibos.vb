' Shared handlers decide whether the receipt grid on a late-bound book form stays editable, and
' adjust date and tax values in the purchases ledger grid. Each method takes the form as Object,
' so members such as Recibos, BookTreeView, gridRecibos and gridLibro are resolved at run time.
' Each method's Catch reports any error in a message box prefixed with the method name and does
' not rethrow it. The two receipt handlers lock or unlock the grid from the receipt ID, the
' tree-view values, the user's permissions or an existing invoice row. ComprasDisableEditControls
' runs three passes over the rows bound to gridLibro, each guarded by the same company check.
Option Compare Binary
Option Explicit On

Imports LORVAVEX.MINETRA.CoreFoundation

Partial Public Class BookEventHandlers
#Region "Recibos"
    ''' <summary>
    ''' Locks the receipt grid or re-enables it. With a numeric receipt ID, the grid locks when
    ''' CBCondiciones or CBPagaFact holds a number above zero, or when the user lacks permission
    ''' entry 1. For example, CBCondiciones "3" locks it, while "0" or "abc" falls through to the
    ''' other tests. Without a numeric ID, only the permission test applies. A Nothing form changes
    ''' nothing.
    ''' </summary>
    Public Shared Sub BrararaDisableControlsRecibos(ByVal eBookForm As Object)
        Try
            If Not eBookForm Is Nothing Then
                'Consultando el ID del sistema de permisos
                Dim eBook As ABCP.EntityObjects.CLS_SystemInfo = New ABCP.BusinessLayer.CLS_System().GetEntityObject(ABCP.SystemInfo.se_xBook)
                ' eBookID stays 0 when no system entity is returned. Every permission test below
                ' requires eBookID > 0, so in that case permissions never lock the grid.
                Dim eBookID As Integer = 0 : If Not eBook Is Nothing Then eBookID = eBook.Id
                'Obteniendo los permisos del usuario logeado en el sistema eBook
                Dim Permisos As PROCNASA.Classes.CLS_PERMISOS = PROCNASA.Classes.CLS_PERMISOS.GetPermisosByUserAndSystem_(eBookID, PROCNASA.[GLOBAL].gUsuario.ID)
                If Not String.IsNullOrEmpty(CType(eBookForm.Recibos.txtIdRecibo.Text, String)) AndAlso _
                    IsNumeric(eBookForm.Recibos.txtIdRecibo.Text) Then
                    Dim sqlCond As String = CType(eBookForm.BookTreeView.GetValue("CBCondiciones"), String)
                    Dim sqlPaga As String = CType(eBookForm.BookTreeView.GetValue("CBPagaFact"), String)
                    ' IsNumeric is tested before Val, so a value that only starts with digits is
                    ' not counted. Each value must also be above zero to lock the grid.
                    If (Not String.IsNullOrEmpty(sqlCond) AndAlso IsNumeric(sqlCond) AndAlso Val(sqlCond) > 0) _
                    OrElse (Not String.IsNullOrEmpty(sqlPaga) AndAlso IsNumeric(sqlPaga) AndAlso Val(sqlPaga) > 0) _
                    OrElse (eBookID > 0 AndAlso Not Permisos(1)) Then
                        'Ocultando los controles
                        With eBookForm
                            ' The buttons are handled before the grid is disabled, as in the other
                            ' locking branches.
                            .BookTreeView.handle_buttons()
                            .gridRecibos.Enabled = False
                        End With
                    Else
                        'Habilitando los controles
                        eBookForm.gridRecibos.Enabled = True
                    End If
                ElseIf eBookID > 0 AndAlso Not Permisos(1) Then
                    'Ocultando los controles
                    With eBookForm
                        .BookTreeView.handle_buttons()
                        .gridRecibos.Enabled = False
                    End With
                Else
                    'Habilitando los controles
                    eBookForm.gridRecibos.Enabled = True
                End If
            End If
        Catch ex As Exception
            ' Because the exception is only shown, the grid keeps whatever Enabled state it had
            ' reached before the failure.
            Windows.Forms.MessageBox.Show(String.Format("BrararaDisableControlsRecibos: {0}", ex.Message))
        End Try
    End Sub
    ''' <summary>
    ''' Locks the receipt grid when the numeric receipt ID matches SerieNumero_Fact in a
    ''' tbFacturaCapital row with a positive Id, and enables it otherwise. When the form is Nothing
    ''' or the ID text is empty or non-numeric, the grid is left untouched.
    ''' BrararaDisableControlsRecibos would enable it in that case.
    ''' </summary>
    Public Shared Sub MemberDisableControlsRecibos(ByVal eBookForm As Object)
        Try : If Not eBookForm Is Nothing AndAlso Not String.IsNullOrEmpty(CType(eBookForm.Recibos.txtIdRecibo.Text, String)) AndAlso _
            IsNumeric(eBookForm.Recibos.txtIdRecibo.Text) Then
                ' Single quotes are doubled so the receipt ID stays inside the SQL string literal.
                ' The scalar returns the Id of any one matching row, because TOP(1) has no ORDER
                ' BY.
                Dim exiteRecibo As String = CStr(PROCNASA.DataAccess.SqlHelper.ExecuteScalar(
                                            String.Format("SELECT TOP(1) [Id] FROM [tbFacturaCapital] WHERE [SerieNumero_Fact]='{0}'",
                                            CType(eBookForm.Recibos.txtIdRecibo.Text, String).Replace("'", "''")), PROCNASA.[GLOBAL].CONFIG.SystemConnectionString))
                ' When no row matches, exiteRecibo fails these tests and the grid is re-enabled.
                If Not exiteRecibo Is Nothing AndAlso IsNumeric(exiteRecibo) AndAlso CType(exiteRecibo, Integer) > 0 Then
                    'Ocultando los controles
                    eBookForm.BookTreeView.handle_buttons()
                    eBookForm.gridRecibos.Enabled = False
                Else
                    'Habilitando los controles
                    eBookForm.gridRecibos.Enabled = True
                End If
            End If
        Catch ex As Exception
            Windows.Forms.MessageBox.Show(String.Format("MemberDisableControlsRecibos: {0}", ex.Message))
        End Try
    End Sub
    ''' <summary>
    ''' Prepares the purchases ledger grid. It locks the receipt grid for five configured nodes. It
    ''' then loads document 1 of the purchases book. When the document header's company matches the
    ''' form's company, it adjusts read-only cells, zero dates and tax columns in the rows bound to
    ''' gridLibro.
    ''' </summary>
    Public Shared Sub ComprasDisableEditControls(ByVal eBookForm As Object)
        Dim Row, RowReview, row_ As DataRow, DTTS, DTTs_ As DataTable, _
            DGV, DGV_1, DGV_2 As Windows.Forms.DataGridView, i As Int32, _
            idCuenta, idEmpresa As String, Rows, RowsReview, RowsReview_ As DataRow(), objDocument As eBook.BusinessLayer.CLS_Book_Document
        Try
            Dim NodePath As String = eBookForm.BookTreeView.GetValue("Nodo").ToString().Trim()
            Dim Tipo As String = eBookForm.BookTreeView.GetValue("Tipo").ToString().Trim()
            ' Locking here does not end the method; the passes below still run for these nodes.
            If Not eBookForm Is Nothing AndAlso (NodePath = PROCNASA.[GLOBAL].CONFIG.const_Node_Abono_Clientes Or _
                NodePath = PROCNASA.[GLOBAL].CONFIG.const_Node_Pagos_Realizados Or _
                NodePath = PROCNASA.[GLOBAL].CONFIG.const_Node_othProveedorPagoRealizado Or _
                NodePath = PROCNASA.[GLOBAL].CONFIG.const_Node_Gastos_efectuados Or _
                NodePath = PROCNASA.[GLOBAL].CONFIG.const_Node_PlaneacionFinanciera) Then
                With eBookForm
                    .BookTreeView.handle_buttons()
                    .gridRecibos.Enabled = False
                End With
            End If
            'Variable de Estado
            DTTs_ = New Data.DataTable
            DTTS = New Data.DataTable
            'Datos del Documento
            idEmpresa = eBookForm.BookTreeView.GetValue("txtEmpresaID").ToString().Trim()
            'Datos del Libro
            objDocument = New eBook.BusinessLayer.CLS_Book_Document(New eBOOK.BusinessLayer.CLS_Book().GetBook(PROCNASA.[GLOBAL].CONFIG.const_idLibroCompras))
            objDocument.SetNumDocto(1) 'Factura
            'Evaluamos
            If Not objDocument.dtEnc Is Nothing AndAlso objDocument.dtEnc.Rows.Count > 0 AndAlso objDocument.dtEnc.Rows(0)("idEmpresa") = idEmpresa Then
                DGV = New Windows.Forms.DataGridView
                DGV = CType(eBookForm.gridLibro, Windows.Forms.DataGridView)
                If DGV.Columns("sys_display").Visible = True Then
                    DGV.ColumnHeadersHeight = 33
                    DGV.AllowUserToAddRows = False
                    DGV.AllowUserToDeleteRows = False
                End If
                ' Tipo "0" turns add and delete back on even if they were just turned off above,
                ' and it hides the date and display columns. Any other Tipo shows the sys_display
                ' menu item instead.
                If Tipo = "0" Then
                    'Parche
                    DGV.AllowUserToAddRows = True
                    DGV.AllowUserToDeleteRows = True
                    DGV.Columns("fecVencimient").Visible = False 'Adicion Automatica
                    DGV.ColumnHeadersHeight = 33
                    With eBookForm
                        .BookTreeView.SetColumnVisible("idDocumento", False)
                        .BookTreeView.SetColumnVisible("sys_display", False)
                        .BookTreeView.SetColumnVisible("fecVencimient", False)
                        .BookTreeView.SetColumnVisible("fecPago", False)
                    End With
                Else
                    eBookForm.BookTreeView.SetMenuItemVisible("sys_display", True)
                End If
                ' An empty filter and sort return the current rows in table order. i pairs each
                ' data row with the grid row at the same position, so the grid must list rows in
                ' that same order.
                Rows = CType(DGV.DataSource, DataTable).Select(String.Empty, String.Empty, DataViewRowState.CurrentRows)
                If Not Rows Is Nothing AndAlso Rows.Length > 0 Then
                    i = 0
                    For Each Row In Rows
                        ' When EstaEnRecibo is true, the display, due-date and payment-date cells
                        ' of the row become read-only. DBNull counts as false.
                        DGV.Rows(i).Cells("sys_display").ReadOnly = CType(IIf(IsDBNull(Row("EstaEnRecibo")), False, Row("EstaEnRecibo")), Boolean)
                        DGV.Rows(i).Cells("fecVencimient").ReadOnly = CType(IIf(IsDBNull(Row("EstaEnRecibo")), False, Row("EstaEnRecibo")), Boolean)
                        DGV.Rows(i).Cells("fecPago").ReadOnly = CType(IIf(IsDBNull(Row("EstaEnRecibo")), False, Row("EstaEnRecibo")), Boolean)
                        i += 1
                        ' A stored "0" is cleared to DBNull, so the empty-date test below treats
                        ' it as unset.
                        If Row("fecVencimient").ToString() = "0" Then Row("fecVencimient") = DBNull.Value
                        If Row("fecPago").ToString() = "0" Then Row("fecPago") = DBNull.Value
                        If NodePath = PROCNASA.[GLOBAL].CONFIG.const_Node_Gastos_efectuados Then
                            idCuenta = Row("idDocumento").ToString
                            ' For every row, consultaIva is run again. The pagaIva text from its
                            ' first row becomes the column list selected from uFn_Documents_Resume
                            ' for this document and 'Debito'.
                            DTTs_ = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable("consultaIva", PROCNASA.[GLOBAL].CONFIG.SystemConnectionString)
                            DTTS = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("SELECT " & DTTs_.Rows(0)("pagaIva").ToString.Trim & " FROM [dbo].[uFn_Documents_Resume] ('{0}','Debito')", idCuenta.Replace("'", "''")), PROCNASA.[GLOBAL].CONFIG.SystemConnectionString)
                            If Not DTTS Is Nothing AndAlso DTTS.Rows.Count > 0 Then
                                ' A date is filled only when it is empty. For example, a stored
                                ' "0" is cleared above, then set from FechaPagoOriginal, such as
                                ' 45000. A null source writes 0, and that 0 is not cleared again
                                ' in this pass.
                                If IsDBNull(Row("fecVencimient")) OrElse Row("fecVencimient").ToString() = "0" Then
                                    If Not IsDBNull(DTTS.Rows(0)("FechaPagoOriginal")) Then
                                        ' The value goes through ToString and CDbl, so it is
                                        ' parsed with the current culture.
                                        Row("fecVencimient") = CDbl(DTTS.Rows(0)("FechaPagoOriginal").ToString)
                                    Else
                                        Row("fecVencimient") = 0
                                    End If
                                End If
                                If IsDBNull(Row("fecPago")) OrElse Row("fecPago").ToString() = "0" Then
                                    If Not IsDBNull(DTTS.Rows(0)("FechaPago")) Then
                                        Row("fecPago") = CDbl(DTTS.Rows(0)("FechaPago").ToString)
                                    Else
                                        Row("fecPago") = 0
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If
            End If

            'Document
            If Not objDocument.dtEnc Is Nothing AndAlso objDocument.dtEnc.Rows.Count > 0 AndAlso objDocument.dtEnc.Rows(0)("idEmpresa") = idEmpresa Then
                ' Second pass: it runs only when IvaRetenido is visible and NodePath equals the
                ' literal text "Planeacion". It copies Retencion1 into Prorrateo2, IvaCausado1
                ' into IvaRetenido and Baseimponible2 into the same column, writing 0 for each
                ' null source.
                DGV_1 = New Windows.Forms.DataGridView
                DGV_1 = CType(eBookForm.gridLibro, Windows.Forms.DataGridView)
                If DGV_1.Columns("IvaRetenido").Visible = True Then
                    DGV_1.ColumnHeadersHeight = 33
                    DGV_1.AllowUserToAddRows = False
                    DGV_1.AllowUserToDeleteRows = False
                    If NodePath = "Planeacion" Then
                        RowsReview = CType(DGV_1.DataSource, DataTable).Select(String.Empty, String.Empty, DataViewRowState.CurrentRows)
                        If Not RowsReview Is Nothing AndAlso RowsReview.Length > 0 Then
                            For Each RowReview In RowsReview
                                If RowReview("fecVencimient").ToString() = "0" Then RowReview("fecVencimient") = DBNull.Value
                                idCuenta = RowReview("idDocumento").ToString
                                DTTs_ = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable("consultaIva", PROCNASA.[GLOBAL].CONFIG.SystemConnectionString)
                                ' Only the first row of the resume result is read.
                                DTTS = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("SELECT " & DTTs_.Rows(0)("pagaIva").ToString.Trim & " FROM [dbo].[uFn_Documents_Resume] ('{0}','Debito')", idCuenta.Replace("'", "''")), PROCNASA.[GLOBAL].CONFIG.SystemConnectionString)
                                If Not DTTS Is Nothing AndAlso DTTS.Rows.Count > 0 Then
                                    If Not IsDBNull(DTTS.Rows(0)("Retencion1")) Then
                                        RowReview("Prorrateo2") = CDbl(DTTS.Rows(0)("Retencion1").ToString)
                                    Else
                                        RowReview("Prorrateo2") = 0
                                    End If
                                    If Not IsDBNull(DTTS.Rows(0)("IvaCausado1")) Then
                                        RowReview("IvaRetenido") = CDbl(DTTS.Rows(0)("IvaCausado1").ToString)
                                    Else
                                        RowReview("IvaRetenido") = 0
                                    End If
                                    If Not IsDBNull(DTTS.Rows(0)("Baseimponible2")) Then
                                        RowReview("Baseimponible2") = CDbl(DTTS.Rows(0)("Baseimponible2").ToString)
                                    Else
                                        RowReview("Baseimponible2") = 0
                                    End If
                                End If
                            Next
                        End If
                    End If
                End If
            End If

            'Document
            If Not objDocument.dtEnc Is Nothing AndAlso objDocument.dtEnc.Rows.Count > 0 AndAlso objDocument.dtEnc.Rows(0)("idEmpresa") = idEmpresa Then
                DGV_2 = New Windows.Forms.DataGridView
                DGV_2 = CType(eBookForm.gridLibro, Windows.Forms.DataGridView)
                ' In a single-line If, every statement joined by a colon belongs to Then. The
                ' header height is therefore changed only for the planning node.
                If NodePath = PROCNASA.[GLOBAL].CONFIG.const_Node_PlaneacionFinanciera Then DGV_2.Columns("estado").Visible = True : DGV_2.ColumnHeadersHeight = 33
                RowsReview_ = CType(DGV_2.DataSource, DataTable).Select(String.Empty, String.Empty, DataViewRowState.CurrentRows)
                If Not RowsReview_ Is Nothing AndAlso RowsReview_.Length > 0 Then
                    For Each row_ In RowsReview_
                        ' Third pass: it ignores the node and column visibility, so a "0" due date
                        ' always ends as DBNull here. This includes a 0 written by the first pass.
                        If row_("fecVencimient").ToString() = "0" Then row_("fecVencimient") = DBNull.Value
                    Next
                End If
            End If

        Catch ex As Exception
            ' A failure in any pass stops the later passes, but rows already changed keep their
            ' new values.
            Windows.Forms.MessageBox.Show(String.Format("ComprasDisableEditControls: {0}", ex.Message))
        End Try
    End Sub
#End Region

End Class
