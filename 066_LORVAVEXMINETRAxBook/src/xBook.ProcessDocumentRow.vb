' Validates and fills in the current row of a DataGridView passed in as e, for a row that names an
' inventory item by code. Each of the three functions first checks that no other row already uses
' the same code. Each then reads the stock table named by the first row of politica_auxiliar and
' writes cost and balance values into the current row. ValidateRowCode can fall back to asking the
' user for a cost through PromptForPrice. ProcessDocumentRow also reads values from sender by late
' binding, runs several scalar queries and ends with UpdateInvoiceLineTotals.
Imports System.Windows.Forms
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.GLOBAL
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Partial Public Class xBook
    ''' <summary>
    ''' Returns True when e is not a grid, when the code cell is blank, or when the lookup finished.
    ''' Returns False when the code repeats another row's code or no stock row matches. The sender
    ''' argument is not read.
    ''' </summary>
    Private Shared Function ValidateRowCode(ByVal sender As Object, ByVal e As Object) As Boolean
        Dim dgvEst As DataGridView
        Try
            ' The implicit conversion throws when e is not a DataGridView, and that case returns
            ' True so the caller goes on with nothing changed.
            dgvEst = e
        Catch ex As Exception
            Return True
        End Try
        Try
            ' The null-or-empty test and the trimmed test together skip cells that are empty or
            ' hold only spaces, such as "   ".
            If Not String.IsNullOrEmpty(dgvEst.CurrentRow.Cells("Codigo").Value) Then
                If Not dgvEst.CurrentRow.Cells("Codigo").Value.ToString.Trim = String.Empty Then
                    Dim codigo As String = CStr(dgvEst.CurrentRow.Cells("Codigo").Value)
                    ' Single quotes are doubled so the code can sit inside the quoted literal of
                    ' the lookup query, so O'NEIL becomes O''NEIL.
                    Dim codigoSql As String = codigo.Replace("'", "''")

                    Dim cantidad As Double
                    Try
                        cantidad = CDbl(dgvEst.CurrentRow.Cells("Cantidad").Value)
                    Catch
                    End Try
                    '*********VALIDANDO QUE NO SE REPITA LA CUENTA CONTABLE**************
                    Try
                        ' Every row except the current one is compared, and rows whose code is
                        ' DBNull are skipped. The first match clears the current code cell, so the
                        ' user must type it again, and returns False.
                        For Each filax As DataGridViewRow In dgvEst.Rows
                            If Not filax.Index = dgvEst.CurrentRow.Index Then
                                If Not IsDBNull(filax.Cells("Codigo").Value) Then
                                    If filax.Cells("Codigo").Value = codigo Then
                                        MsgBox(String.Format("EXISTE OTRO ITEM CUYO CODIGO ES: {0}, POR FAVOR VERIFIQUE...", codigo))
                                        dgvEst.CurrentRow.Cells("Codigo").Value = String.Empty
                                        Return False
                                    End If
                                End If
                            End If
                        Next
                    Catch ex As Exception
                        MsgBox(String.Format("ERROR VALIDANDO QUE NO EXISTIERA OTRA CUENTA CONTABLE EN EL PEDIDO... INTENTELO NUEVAMENTE MAS TARDE... DETALLES:{0}", ex.Message))
                        Return False
                    End Try
                    '*********************************************************************
                    Dim dtParamX As DataTable = SqlHelper.ExecuteDatatable("select * from politica_auxiliar", CONFIG.SystemConnectionString)
                    If dtParamX IsNot Nothing AndAlso dtParamX.Rows.Count > 0 AndAlso Not dtParamX.Rows(0)("nombre_tabla").ToString.Trim = String.Empty Then
                        ' The table name is joined into the text, while the escaped code goes in
                        ' through the {0} placeholder.
                        Dim dt As DataTable = SqlHelper.ExecuteDatatable(String.Format("select * from " & dtParamX.Rows(0)("nombre_tabla").ToString.Trim & " where cod_auxiliar='{0}'", codigoSql), CONFIG.SystemConnectionString)
                        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                            Dim row As DataRow = dt.Rows(0)
                            ' The stored unit cost is written first as a fallback, and the next
                            ' branch replaces it only when there is stock.
                            dgvEst.CurrentRow.Cells("Cost. Uni.").Value = CDbl(row("cos_uni_merc").ToString)
                            ' With stock on hand, the cost becomes the average value per unit. For
                            ' example, Val_final_merc 250 over Exi_final_uni 8 gives 31.25,
                            ' rounded to 5 decimals.
                            If CDbl(row("Exi_final_uni")) > 0 Then
                                dgvEst.CurrentRow.Cells("Cost. Uni.").Value = Math.Round(row("Val_final_merc") / row("Exi_final_uni"), 5)
                            End If
                            ' A cost of zero sends the user to PromptForPrice, which keeps asking
                            ' until it gets a positive number.
                            If dgvEst.CurrentRow.Cells("Cost. Uni.").Value = 0 Then
                                PromptForPrice(dgvEst)
                            End If
                            ' Saldo shows the stock units exactly as stored, with nothing
                            ' subtracted.
                            dgvEst.CurrentRow.Cells("Saldo").Value = row("Exi_final_uni")
                        Else
                            ' An unknown code returns False but, unlike the duplicate case, leaves
                            ' the code cell as typed.
                            Return False
                        End If
                    End If
                End If
            End If
            Return True
        Catch ex As Exception
            ' After the message, the function ends with no Return, so VB gives back the Boolean
            ' default, False.
            MsgBox(String.Format("ERROR ASIGNANDO COST. INICIAL DE INVENTARIO... INTENTELO NUEVAMENTE. DETALLES: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Calls itself again after each rejected entry, so it returns only once a positive cost is
    ''' written to the cell.
    ''' </summary>
    Private Shared Sub PromptForPrice(ByVal dgv As DataGridView)
        Dim precio As Double
        ' The box opens with the current cost as its default. A cancelled InputBox returns an
        ' empty string, which counts as blank and leads to another prompt.
        Dim valor As String = InputBox("Ingrese el costo Unitario del Item", "Información Requerida", CStr(dgv.CurrentRow.Cells("Cost. Uni.").Value))
        If valor = String.Empty Then
            MsgBox("NO PUEDE DEJAR EN BLANCO EL COSTO UNITARIO...")
            PromptForPrice(dgv)
            Exit Sub
        End If
        ' Text that is not numeric makes CDbl throw, and the exception goes up to the caller's
        ' Catch.
        precio = CDbl(valor)
        ' Zero is rejected as well as negatives, so entering 0 asks again.
        If precio <= 0 Then
            MsgBox("NO PUEDA SER NEGATIVO")
            PromptForPrice(dgv)
            Exit Sub
        End If
        dgv.CurrentRow.Cells("Cost. Uni.").Value = precio
    End Sub

    ''' <summary>
    ''' Has the same shape as ValidateRowCode, but it rejects items with no stock and shows stock
    ''' minus a queried quantity. It returns True for a non-grid e or a blank code.
    ''' </summary>
    Private Shared Function LoadRowDetails(ByVal sender As Object, ByVal e As Object) As Boolean
        Dim dgvEst As DataGridView
        Try
            dgvEst = e
        Catch ex As Exception
            Return True
        End Try
        Try
            If Not String.IsNullOrEmpty(dgvEst.CurrentRow.Cells("Codigo").Value) Then
                If Not dgvEst.CurrentRow.Cells("Codigo").Value.ToString.Trim = String.Empty Then
                    Dim codigo As String = CStr(dgvEst.CurrentRow.Cells("Codigo").Value)
                    Dim codigoSql As String = codigo.Replace("'", "''")
                    '*********VALIDANDO QUE NO SE REPITA LA CUENTA CONTABLE**************
                    Try
                        For Each filax As DataGridViewRow In dgvEst.Rows
                            If Not filax.Index = dgvEst.CurrentRow.Index Then
                                If Not IsDBNull(filax.Cells("Codigo").Value) Then
                                    If filax.Cells("Codigo").Value = codigo Then
                                        MsgBox(String.Format("EXISTE OTRO ITEM CUYO CODIGO ES: {0}, POR FAVOR VERIFIQUE...", codigo))
                                        dgvEst.CurrentRow.Cells("Codigo").Value = String.Empty
                                        Return False
                                    End If
                                End If
                            End If
                        Next
                    Catch ex As Exception
                        ' The message text comes from StringLookup and receives the exception text
                        ' as {0}.
                        MsgBox(String.Format(StringLookup.dc(1078706792), ex.Message))
                        Return False
                    End Try
                    '*********************************************************************
                    Dim dtParamX As DataTable = SqlHelper.ExecuteDatatable("select * from politica_auxiliar", CONFIG.SystemConnectionString)
                    If dtParamX IsNot Nothing AndAlso dtParamX.Rows.Count > 0 AndAlso Not dtParamX.Rows(0)("nombre_tabla").ToString.Trim = String.Empty Then
                        ' The query prefix comes from StringLookup and is followed by the policy
                        ' table name and the cod_auxiliar filter.
                        Dim dt As DataTable = SqlHelper.ExecuteDatatable(String.Format(StringLookup.dc(1078707676) & dtParamX.Rows(0)("nombre_tabla").ToString.Trim & " where cod_auxiliar='{0}'", codigoSql), CONFIG.SystemConnectionString)
                        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                            Dim row As DataRow = dt.Rows(0)
                            ' Zero or negative stock rejects the item with a message. Positive
                            ' stock copies one column of the stock row into the grid cell with the
                            ' same name, then sets the average cost.
                            If row("Exi_final_uni") > 0 Then
                                dgvEst.CurrentRow.Cells(StringLookup.dc(1078668865)).Value = row(StringLookup.dc(1078668865))
                                dgvEst.CurrentRow.Cells("Cost. Uni.").Value = Math.Round(row("Val_final_merc") / row("Exi_final_uni"), 5)
                                ' The quantity query is formatted from two StringLookup values and
                                ' the escaped code. The result is subtracted from stock, so stock
                                ' 10 and quantity 3 give a Saldo of 7.
                                Dim cantidad As Double = CDbl(SqlHelper.ExecuteScalar(String.Format(StringLookup.dc(1078707636), StringLookup.dc(1078707394), StringLookup.dc(1078707431), codigoSql), CONFIG.SystemConnectionString))
                                dgvEst.CurrentRow.Cells("Saldo").Value = row("Exi_final_uni") - cantidad
                            Else
                                MsgBox(String.Format("EL ITEM {0} NO DISPONE DE CUENTAS CORRIENTES SE SALDO CERO 0, POR FAVOR VERIFIQUE..", codigo, row("Exi_final_uni").ToString))
                                Return False
                            End If
                        Else
                            Return False
                        End If
                    End If
                End If
            End If
            Return True
        Catch ex As Exception
            ' This falls through to the default return value, False.
            MsgBox(String.Format("ERROR ASIGNANDO SALDO DE INVENTARIO... INTENTELO NUEVAMENTE. DETALLES: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Unlike the other two functions, a blank code here falls out of the Try and returns False. An
    ''' item with no stock is priced at its stored unit cost instead of being rejected.
    ''' </summary>
    Private Shared Function ProcessDocumentRow(ByVal sender As Object, ByVal e As Object) As Boolean
        Dim valorAuxiliar As String = String.Empty
        Dim sql As String = String.Empty
        Dim tableName As String = String.Empty

        Dim dgvEst As DataGridView
        Try
            dgvEst = e
        Catch ex As Exception
            Return True
        End Try

        ' A CLS_Book_Document is built from the book that GetBook returns, and its document number
        ' is set to 1 before any row checks.
        Dim book As New CLS_Book_Document(New CLS_Book().GetBook(StringLookup.dc(1078658196)))
        book.SetNumDocto(1)

        ' sender is read by property name at run time. This runs outside any Try, so a sender
        ' without that member raises an exception to the caller.
        Dim senderValor As Object = CallByName(sender, StringLookup.dc(1078660334), CallType.Get)
        If senderValor IsNot Nothing Then
            Dim cuentaCorriente As String = CallByName(senderValor, StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078657470)).ToString.Trim
            ' A blank value, or one equal to the looked-up marker string, shows an information
            ' message and returns True with the row left unprocessed.
            If cuentaCorriente = String.Empty Or cuentaCorriente = StringLookup.dc(1078657395) Then
                MessageBox.Show(StringLookup.dc(1078698490), String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return True
            End If
        End If

        Try
            If Not String.IsNullOrEmpty(dgvEst.CurrentRow.Cells(StringLookup.dc(1078657314)).Value) Then
                If Not dgvEst.CurrentRow.Cells(StringLookup.dc(1078657314)).Value.ToString.Trim = String.Empty Then
                    Dim codigo As String = CStr(dgvEst.CurrentRow.Cells(StringLookup.dc(1078657314)).Value)

                    Dim cantidad As Double
                    Try
                        ' A failed conversion is swallowed and cantidad stays 0.
                        cantidad = CDbl(dgvEst.CurrentRow.Cells(StringLookup.dc(1078657307)).Value)
                    Catch
                    End Try

                    ' Reads the same sender property again. valorPrincipal uses the same index as
                    ' cuentaCorriente above, and valorSecundario uses a second index that defaults
                    ' to the marker string when blank.
                    If CallByName(sender, StringLookup.dc(1078660334), CallType.Get) IsNot Nothing Then
                        Dim valorPrincipal As String = CallByName(CallByName(sender, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078657470)).ToString.Trim
                        Dim valorSecundario As String = CallByName(CallByName(sender, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078698380)).ToString.Trim
                        If valorSecundario = String.Empty Then
                            valorSecundario = StringLookup.dc(1078657395)
                        End If

                        Dim codigoSql As String = codigo.Replace("'", "''")
                        Dim fieldPath As String = String.Format(StringLookup.dc(1078698428), StringLookup.dc(1078657470), valorPrincipal)
                        Try
                            ' Building CLS_BookDataset and reading the first header row works as a
                            ' check. Any failure, such as no rows or a missing column, shows
                            ' fieldPath and returns False.
                            Dim TheTemp As String = CStr(New CLS_BookDataset(StringLookup.dc(1078708458), fieldPath).HeaderTable.Rows(0)(StringLookup.dc(1078708370)))
                        Catch ex As Exception
                            MsgBox(String.Format("El Código  del Auxiliar en {0}, no puede resolverse normalizada {1}....", ex.Message, fieldPath))
                            Return False
                        End Try

                        sql = "select * from politica_auxiliar"
                        Dim table As DataTable = SqlHelper.ExecuteDatatable(sql, CONFIG.SystemConnectionString)
                        ' tableName stays String.Empty when politica_auxiliar has no usable row,
                        ' and the queries below are built with it as it is.
                        If table IsNot Nothing AndAlso table.Rows.Count > 0 AndAlso Not table.Rows(0)("nombre_tabla").ToString.Trim = String.Empty Then
                            tableName = table.Rows(0)("nombre_tabla").ToString.Trim
                        End If

                        ' Three escaped values fill the format in order: valorSecundario, the
                        ' code, then valorPrincipal.
                        sql = String.Format(StringLookup.dc(1078708330), valorSecundario.Replace("'", "''"), codigoSql, valorPrincipal.Replace("'", "''"))
                        Dim totalDocumento As Double = CDbl(SqlHelper.ExecuteScalar(sql, CONFIG.SystemConnectionString))
                        sql = String.Format(StringLookup.dc(1078709116) & tableName & " where cod_auxiliar='{0}'", codigoSql)
                        Dim totalAuxiliar As Double = CDbl(SqlHelper.ExecuteScalar(sql, CONFIG.SystemConnectionString))
                        sql = String.Format(StringLookup.dc(1078698185) & tableName & " where cod_auxiliar='{0}'", codigoSql)
                        valorAuxiliar = CStr(SqlHelper.ExecuteScalar(sql, CONFIG.SystemConnectionString))
                        ' The scalar read from the stock table is written into a grid cell before
                        ' the duplicate check runs.
                        dgvEst.CurrentRow.Cells(StringLookup.dc(1078698216)).Value = valorAuxiliar

                        '*********VALIDANDO QUE NO SE REPITA LA CUENTA CONTABLE**************
                        Try
                            ' The duplicate check runs after the queries above and, unlike the
                            ' other two functions, does not clear the code cell on a match.
                            For Each filax As DataGridViewRow In dgvEst.Rows
                                If Not filax.Index = dgvEst.CurrentRow.Index Then
                                    If Not IsDBNull(filax.Cells(StringLookup.dc(1078657314)).Value) Then
                                        If filax.Cells(StringLookup.dc(1078657314)).Value = codigo Then
                                            MsgBox(String.Format("EXISTE OTRO ITEM CUYO CODIGO ES: {0}, POR FAVOR VERIFIQUE...", codigo))
                                            Return False
                                        End If
                                    End If
                                End If
                            Next
                        Catch ex As Exception
                            ' The format has one placeholder, so only the exception text appears
                            ' in the message.
                            MsgBox(String.Format("ERROR VALIDANDO QUE NO EXISTIERA OTRA CUENTA CONTABLE EN EL PEDIDO. SE INTENTARA NUEVAMENTE MAS TARDE... DETALLES:{0}", ex.Message, sql))
                            Return False
                        End Try
                        '*********************************************************************

                        sql = String.Format(StringLookup.dc(1078657611) & tableName & " where cod_auxiliar='{0}'", codigoSql)
                        Dim dt As DataTable = SqlHelper.ExecuteDatatable(sql, CONFIG.SystemConnectionString)
                        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                            Dim row As DataRow = dt.Rows(0)
                            ' With positive stock the cost is value over units, for example 100 /
                            ' 3 = 33.33333. Otherwise it is the stored unit cost rounded to 5
                            ' places. Both branches then call UpdateInvoiceLineTotals with the
                            ' same sender and e.
                            If CDbl(row("Exi_final_uni")) > 0 Then
                                dgvEst.CurrentRow.Cells(StringLookup.dc(1078657960)).Value = Math.Round(CDbl(row("Val_final_merc")) / CDbl(row("Exi_final_uni")), 5)
                                UpdateInvoiceLineTotals(sender, e)
                            Else
                                dgvEst.CurrentRow.Cells(StringLookup.dc(1078657960)).Value = Math.Round(CDbl(row("cos_uni_merc")), 5)
                                UpdateInvoiceLineTotals(sender, e)
                            End If
                        Else
                            ' With no matching stock row, the function returns False before any
                            ' totals are updated.
                            Return False
                        End If
                        Return True
                    End If
                    ' This is reached only when the sender property is Nothing. After the message
                    ' the function ends and returns False.
                    MessageBox.Show(String.Format(StringLookup.dc(1078708145), StringLookup.dc(1078699481)))
                End If
            End If
        Catch ex As Exception
            ' The message receives the exception text and the last query built, and the function
            ' then returns False.
            MsgBox(String.Format(StringLookup.dc(1078708035), ex.Message, sql))
        End Try
    End Function

End Class
