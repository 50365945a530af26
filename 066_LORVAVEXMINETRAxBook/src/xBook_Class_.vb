' Event handlers shared on a partial class each take a late-bound book object and the sender that
' fired them. They read a key from the sender or the book, query the system database through the
' shared SqlHelper on the configured connection string, and write the results back into the book's
' variables, its fields or a grid. No state is kept between calls: the database and the book
' object are the only shared state. Each handler catches its own exceptions and shows them in a
' message box, so callers never see one and get False from any handler that has no explicit
' Return.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.EVRERA


Partial Public Class xBook

#Region "Venta de Salón"
#Region "Venta de Salón"
   ''' <summary>
   ''' Calls the duration, hall-rent and totals handlers in that fixed order and ignores their
   ''' return values. With no explicit Return it always yields False.
   ''' </summary>
   Public Shared Function BraneNiaEventoDuracPrecio(ByVal Book As Object, ByVal sender As Object) As Boolean
      Call BraneNiaDuracionEvento(Book, sender)
      Call BraneNiaRentaSalon(Book, sender)
      Call BraneNiaTotales(Book, sender)

   End Function

#End Region
#End Region

   ''' <summary>
   ''' Builds the lookup from two keys: the country of project 1 and the sender control's value. It
   ''' then copies every column of the first matching GNLTDSPL row into book variables of the same
   ''' names.
   ''' </summary>
   Public Shared Function ObtenPaisEstadoDePrefactura(ByVal Book As Object, ByVal Sender As Object) As Boolean

      Dim secu__PAIS_ As String
      Dim dtSEUS_PAIS As DataTable

      Try


         Dim XsecuestadoH As String
         XsecuestadoH = Sender.CONTROL.valor
         ' An empty or non-numeric control value skips both queries, so the book variables keep
         ' whatever they held before.
         If Not (String.IsNullOrEmpty(XsecuestadoH)) AndAlso IsNumeric(XsecuestadoH) Then
            ' The country key always comes from the project row with PROY__PROY=1. An empty result
            ' ends the lookup without any message.
            secu__PAIS_ = PROCNASA.DataAccess.SqlHelper.ExecuteScalar("SELECT SECU__PAIS_ FROM ADMTPROY WHERE ADMTPROY.PROY__PROY=1", PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            If Not (String.IsNullOrEmpty(secu__PAIS_)) Then
               ' Both keys are placed inside double quotes in the query text. Only row 0 is used
               ' later, even if several rows match.
               dtSEUS_PAIS = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("SELECT IMPU__NOMB,DSPL__IVAD FROM GNLTDSPL  WHERE GNLTDSPL.PAIS__PAIS=""{0}"" AND GNLTDSPL.SECU__DSPL=""{1}"" ", secu__PAIS_, XsecuestadoH), PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
               If (dtSEUS_PAIS IsNot Nothing) AndAlso (dtSEUS_PAIS.Rows.Count > 0) Then
                  ' Every column returned becomes a trimmed variable, so adding a column to the
                  ' SELECT list adds a variable with no other change.
                  For Each Xcolumn As DataColumn In dtSEUS_PAIS.Columns
                     Book.VARIABLE.asignar(Xcolumn.ColumnName, dtSEUS_PAIS.Rows(0)(Xcolumn.ColumnName).ToString.Trim())
                  Next
               End If
            End If
         End If
      Catch ex As Exception
         MessageBox.Show(String.Format("Error al generar ObtenPaisEstadoDePrefactura {0}", ex.Message))
      End Try


   End Function

   ''' <summary>
   ''' Reads the account code from the sender control. It copies D_REFE and REFE__REFE from the
   ''' first CNTTCUEN row for that code into book variables, and when no row is found both variables
   ''' are left unchanged.
   ''' </summary>
   Public Shared Function ObtenerCuentasReferenciadas(ByVal Book As Object, ByVal Sender As Object) As Boolean
      Dim dtCuentasReferenciadas As DataTable


      Try
         Dim cuen__cuen As String
         cuen__cuen = Sender.CONTROL.CODIGO
         If Not (String.IsNullOrEmpty(cuen__cuen)) AndAlso IsNumeric(cuen__cuen) Then
            ' The code has already passed IsNumeric, and it is appended directly to the query
            ' text.
            dtCuentasReferenciadas = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable("SELECT * FROM CNTTCUEN WHERE CNTTCUEN.CUEN__CUEN=" + cuen__cuen, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            If (dtCuentasReferenciadas IsNot Nothing) AndAlso (dtCuentasReferenciadas.Rows.Count > 0) Then
               Book.VARIABLE.asignar("D_REFE", dtCuentasReferenciadas.Rows(0).Item("D_REFE").ToString.Trim())
               Book.VARIABLE.asignar("REFE__REFE", dtCuentasReferenciadas.Rows(0).Item("REFE__REFE").ToString.Trim())
            End If
         End If
      Catch ex As Exception
         MessageBox.Show(String.Format("Error al generar ObtenerCuentasReferenciadas {0}", ex.Message))
      End Try

   End Function


   ''' <summary>
   ''' Fills PROY__PROY, D__PROY and ESTA__ESTA from an order row. The form value on the sender
   ''' picks which table and which columns supply them.
   ''' </summary>
   Public Shared Function GetProjectOrderDescription(ByVal Book As Object, ByVal Sender As Object) As Boolean
      Dim pedv__pedv As Integer
      Dim dtOrdenProyecto As DataTable

      Try
         If Sender IsNot Nothing Then
            If Sender.valor IsNot Nothing AndAlso Not String.IsNullOrEmpty(Sender.valor.ToString) Then
               ' CInt throws on text that is not an integer, and the Catch below shows that error.
               ' A value of zero or less skips the lookup entirely.
               pedv__pedv = CInt(Sender.valor.ToString.Trim)
               If pedv__pedv > 0 Then
                  Dim natural As String = Sender.FORMABOOK.Value
                  If Not String.IsNullOrEmpty(natural) Then
                     ' The match is trimmed and upper-cased, so case and surrounding spaces do not
                     ' matter. A value outside the four cases does nothing.
                     Select Case natural.Trim.ToUpper
                        Case "QUERCUS"
                           ' This branch reads DAV_PEDV, takes the name from NOMB_CLIE (one
                           ' underscore) and fills ESTA__ESTA from PEDV__ALMA.
                           dtOrdenProyecto = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("SELECT PEDV__CLIE,NOMB_CLIE,PEDV__ALMA from DAV_PEDV WHERE PEDV__PEDV={0}", pedv__pedv), PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                           If dtOrdenProyecto IsNot Nothing AndAlso dtOrdenProyecto.Rows.Count > 0 Then
                              Book.VARIABLE.asignar("PROY__PROY", dtOrdenProyecto.Rows(0).Item("PEDV__CLIE").ToString.Trim)
                              Book.VARIABLE.asignar("D__PROY", dtOrdenProyecto.Rows(0).Item("NOMB_CLIE").ToString.Trim)
                              Book.VARIABLE.asignar("ESTA__ESTA", dtOrdenProyecto.Rows(0).Item("PEDV__ALMA").ToString.Trim)
                           End If
                        Case "ARIN"
                           ' This branch reads VEN_PEDV and fills ESTA__ESTA from FOPE__FOPE
                           ' instead of PEDV__ALMA.
                           dtOrdenProyecto = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("SELECT PEDV__CLIE,NOMB_CLIE,FOPE__FOPE from VEN_PEDV WHERE PEDV__PEDV={0}", pedv__pedv), PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                           If dtOrdenProyecto IsNot Nothing AndAlso dtOrdenProyecto.Rows.Count > 0 Then
                              Book.VARIABLE.asignar("PROY__PROY", dtOrdenProyecto.Rows(0).Item("PEDV__CLIE").ToString.Trim)
                              Book.VARIABLE.asignar("D__PROY", dtOrdenProyecto.Rows(0).Item("NOMB_CLIE").ToString.Trim)
                              Book.VARIABLE.asignar("ESTA__ESTA", dtOrdenProyecto.Rows(0).Item("FOPE__FOPE").ToString.Trim)
                           End If
                        Case "TURIN"
                           ' This branch uses the same table as the first case but reads the name
                           ' from NOMB__CLIE. Each column name must match the table it is read
                           ' from, or Item throws.
                           dtOrdenProyecto = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("SELECT PEDV__CLIE,NOMB__CLIE,PEDV__ALMA from DAV_PEDV WHERE PEDV__PEDV={0}", pedv__pedv), PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                           If dtOrdenProyecto IsNot Nothing AndAlso dtOrdenProyecto.Rows.Count > 0 Then
                              Book.VARIABLE.asignar("PROY__PROY", dtOrdenProyecto.Rows(0).Item("PEDV__CLIE").ToString.Trim)
                              Book.VARIABLE.asignar("D__PROY", dtOrdenProyecto.Rows(0).Item("NOMB__CLIE").ToString.Trim)
                              Book.VARIABLE.asignar("ESTA__ESTA", dtOrdenProyecto.Rows(0).Item("PEDV__ALMA").ToString.Trim)
                           End If
                        Case "INFER"
                           ' This branch reads IND_PEDV, takes the name from NOMB__CLIE and fills
                           ' ESTA__ESTA from FOPE__FOPE.
                           dtOrdenProyecto = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("SELECT PEDV__CLIE,NOMB__CLIE,FOPE__FOPE from IND_PEDV WHERE PEDV__PEDV={0}", pedv__pedv), PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                           If dtOrdenProyecto IsNot Nothing AndAlso dtOrdenProyecto.Rows.Count > 0 Then
                              Book.VARIABLE.asignar("PROY__PROY", dtOrdenProyecto.Rows(0).Item("PEDV__CLIE").ToString.Trim)
                              Book.VARIABLE.asignar("D__PROY", dtOrdenProyecto.Rows(0).Item("NOMB__CLIE").ToString.Trim)
                              Book.VARIABLE.asignar("ESTA__ESTA", dtOrdenProyecto.Rows(0).Item("FOPE__FOPE").ToString.Trim)
                           End If
                     End Select
                  End If
               End If
            End If
         End If
      Catch ex As Exception
         MessageBox.Show(String.Format("Error al generar GetProjectOrderDescription {0}", ex.Message))
      End Try


   End Function

   ''' <summary>
   ''' Works only on a document whose nume is 0 or below. It lists the orders of the client in the
   ''' CODIGO field in a picker, then writes the chosen order and client back into the book's
   ''' fields.
   ''' </summary>
   Public Shared Function cxcObtenerFacturasDelCliente(ByVal Book As Object, ByVal Sender As Object) As Boolean
      Dim dtCxCFacturas As DataTable
      Dim dtFiltradoCxC As DataTable
      Dim dlCliente As String
      Try
         If Book.nume > 0 Then Return False
         dlCliente = String.Empty
         ' When CAMPOS is Nothing the client stays empty, which leads to the "not found" message
         ' in the Else branch.
         If Book.asc.CAMPOS IsNot Nothing Then dlCliente = Book.asc.CAMPOS.VALOR("CODIGO").ToString.Trim()

         If Not (String.IsNullOrEmpty(dlCliente)) AndAlso IsNumeric(dlCliente) Then
            dtCxCFacturas = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable("SELECT * " _
                                                                           & " FROM (" _
                                                                           & " SELECT A01.PEDV__PEDV,A01.CLIE__CLIE,A02.NOMB__CLIE,A01.ESTA__ESTA D__ESTA" _
                                                                           & " ,A01.ESTA_FACT  D_ESTA_FACT" _
                                                                           & " ,A01.NUME__REFE,A01.FECO__FECO" _
                                                                           & " FROM DAV_PEDV A01" _
                                                                           & " INNER JOIN GNLTCLIE A02 ON A01.CLIE__CLIE=A02.CLIE__CLIE" _
                                                                           & " WHERE A01.CLIE__CLIE=" + dlCliente _
                                                                           & " UNION" _
                                                                           & " SELECT A01.PEDV__PEDV,A01.CLIE__CLIE,A02.NOMB__CLTE NOMB__CLIE,A01.ESTA__ESTA D__ESTA" _
                                                                           & " ,A01.ESTA_FACT  D_ESTA_FACT" _
                , PROCNASA.GLOBAL.CONFIG.SystemConnectionString)

            ' Clone copies only the schema. Select keeps the rows with a non-null PEDV__PEDV,
            ' sorted ascending by it, so rows 12, null, 5 come out as 5, 12.
            dtFiltradoCxC = dtCxCFacturas.Clone
            Dim rowExist() As DataRow = dtCxCFacturas.Select("PEDV__PEDV IS NOT Null", "PEDV__PEDV")

            If (rowExist IsNot Nothing) AndAlso (rowExist.Count > 0) Then
               For Each row As DataRow In rowExist
                  dtFiltradoCxC.ImportRow(row)
               Next
            End If


            ' Each column name is fetched through Columns(...).ColumnName, so a missing column
            ' throws here and ends in the Catch. A Nothing result leaves the fields untouched.
            Dim auxTable As DataRow = PROCNASA.Funciones.ayudaF4x__CxC(dtFiltradoCxC, _
                                                                             String.Empty, _
                                                                             "PEDIDOS" _
                                                                             , True _
                                                                             , dtFiltradoCxC.Columns("PEDV__PEDV").ColumnName _
                                                                             , "REFERENCIA" _
                                                                             , dtFiltradoCxC.Columns("NUME__REFE").ColumnName _
                                                                             , "CLIENTE" _
                                                                             , dtFiltradoCxC.Columns("CLIE__CLIE").ColumnName _
                                                                             , "ESTADO" _
                                                                             , dtFiltradoCxC.Columns("D__ESTA").ColumnName _
                                                                             , "CLIENTE" _
                                                                             , dtFiltradoCxC.Columns("NOMB__CLIE").ColumnName _
                                                                             , "NOMBRE" _
                                                                             , String.Empty _
                                                                             , String.Empty)

            If auxTable IsNot Nothing Then
               ' CODIGO is overwritten with the chosen order number, which replaces the client
               ' code it was read from.
               Book.asc.CAMPOS.asignar("CODIGO", auxTable.Item("PEDV__PEDV").ToString.Trim())
               Book.asc.CAMPOS.asignar("CLIE__CLIE", auxTable.Item("CLIE__CLIE").ToString.Trim())
            End If

         Else
            ' This message also appears when the client code is empty or non-numeric, not only
            ' when no rows exist.
            MessageBox.Show("No se han encontrado documentos en CxC para el cliente", String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
         End If
      Catch ex As Exception
         MessageBox.Show(String.Format("Error al generar cxcObtenerFacturasDelCliente {0}", ex.Message))
      End Try

   End Function

   ''' <summary>
   ''' Gives the sender control the next number from the project counter, but only when the control
   ''' is still empty.
   ''' </summary>
   Private Shared Function UpdateNextNumber(ByVal Book As Object, ByVal sender As Object) As Boolean
      Try

         ' A control that already has a value keeps it, and the handler returns True without
         ' touching the database.
         If sender IsNot Nothing AndAlso (sender.CONTROL.valor IsNot Nothing AndAlso Not String.IsNullOrEmpty(sender.CONTROL.valor.ToString)) Then
            Return True
         End If

         Dim ComandaId As String
         ' The counter always lives on the project row with PROY__PROY=1.
         ComandaId = PROCNASA.DataAccess.SqlHelper.ExecuteScalar("SELECT RCBO__RCBO FROM ADMTPROY WHERE PROY__PROY=1", PROCNASA.GLOBAL.CONFIG.SystemConnectionString)

         If Not String.IsNullOrEmpty(ComandaId) Then
            Dim DT As DataTable
            DT = Nothing

            ' Reads the VRLTRRES row whose key equals the counter, locked for update under
            ' repeatable-read isolation. If no row is found, no number is given.
            DT = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable("SELECT " _
                                                                & " RRES__RRES" _
                                                                & " FROM " _
                                                                & " VRLTRRES" _
                                                                & " WHERE RRES__RRES=" + ComandaId + _
                                                                " FOR UPDATE WITH RR", PROCNASA.GLOBAL.CONFIG.SystemConnectionString)

            If DT IsNot Nothing AndAlso DT.Rows.Count > 0 Then

               Dim N_Val__RRESv As String = String.Empty
               N_Val__RRESv = DT.Rows(0).Item("RRES__RRES").ToString.Trim

               ' Compare-and-set on the counter: it advances only if RCBO__RCBO still equals the
               ' value read earlier. If another caller has already moved it, the row is left
               ' alone and this control gets no number. Example: counter 57 gives this control 57
               ' and the counter becomes 58.
               If PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery("UPDATE ADMTPROY SET RCBO__RCBO=" + CStr(CDbl(N_Val__RRESv) + 1) + _
                                                             " WHERE ADMTPROY.PROY__PROY=1 AND RCBO__RCBO=" + ComandaId, PROCNASA.GLOBAL.CONFIG.SystemConnectionString) > 0 Then
                  ' The control is set only after the conditional update has changed a row.
                  sender.CONTROL.valor = N_Val__RRESv
               Else
                  MsgBox("No se ha podido encontrar el número de la siguiente solicitud.")
               End If

            Else
               MsgBox("No se ha podido encontrar el número de la siguiente solicitud.")
            End If
         Else
            MsgBox("No se ha podido encontrar el número de la siguiente solicitud.")
         End If

         ' Returns True whether or not a number was assigned. Only an exception makes it return
         ' False.
         Return True

      Catch ex As Exception
         MessageBox.Show("Error al ejecutar el evento 'ElsaTia..': " & ex.Message)
      End Try


   End Function

   ''' <summary>
   ''' Replaces the rows of the book's grid with the detail lines of the BODA document linked to the
   ''' reference number in NUME__REFE, after the user confirms.
   ''' </summary>
   Private Shared Function CopyDocumentDetailsToGrid(ByVal Book As Object, ByVal Sender As Object) As Boolean
      Dim x_row As DataRow
      Dim DtDetDocu As DataTable
      Dim NewRow As DataRow
      Dim BookFact_REFE As CLS_Book_Document
      Dim BookBODA_REFE As CLS_Book_Document
      Dim ArraRowsSel As DataRow()
      Dim IntSubEventos As Double

      Dim GRVEventosFact As System.Windows.Forms.DataGridView

      ' Book.FUNC must be a DataGridView whose DataSource is a DataTable, because that table is
      ' edited directly further down.
      GRVEventosFact = Book.FUNC

      Try


         ' Document 1 of book 043 is loaded only for the CLIE__CLIE in its first header row, which
         ' narrows the BODA search below.
         BookFact_REFE = New CLS_Book_Document(New CoreFoundation.eBOOK.BusinessLayer.CLS_Book().GetBook("043"))
         BookFact_REFE.SetNumDocto(1)

         Dim STR_NUME__NUME As String

         STR_NUME__NUME = Book.VARIABLE.VALOR("NUME__REFE").ToString.Trim

         Dim LngNumeRefe As Long

         ' The checks short-circuit, so the confirmation is asked only for a reference that parses
         ' as a Long. Answering No leaves the grid untouched, and the method still returns True.
         If Not (STR_NUME__NUME.Trim() = String.Empty) AndAlso Long.TryParse(STR_NUME__NUME.Trim(), LngNumeRefe) AndAlso MsgBox(String.Format("Se van a cargar los sub-eventos del servicio {0}.", STR_NUME__NUME.Trim()), MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then


            ' Finds the BODA header whose order and client both match. Row 0's SEEN__SEEN becomes
            ' the document number, and when nothing matches, Rows(0) throws and the Catch handles
            ' it.
            Dim BookAsociadoBODA = New CLS_BookDataset("BODA",
                                         String.Format("WHERE {0}={1} AND {2}={3} FOR READ WITH CS",
                                                         "BNCTDENC.PEDV__PEDV", LngNumeRefe, "BNCTDENC.CLIE__CLIE", BookFact_REFE.dtEnc.Rows(0)("CLIE__CLIE")))

            BookBODA_REFE = New CLS_Book_Document(New CoreFoundation.eBOOK.BusinessLayer.CLS_Book().GetBook("BODA"))
            BookBODA_REFE.SetNumDocto(CInt(BookAsociadoBODA.HeaderTable.Rows(0).Item("SEEN__SEEN")))


            DtDetDocu = GRVEventosFact.DataSource
            ' CurrentRows leaves out rows that are already deleted. Delete removes rows added
            ' since the last AcceptChanges at once and only marks the others as Deleted.
            ArraRowsSel = DtDetDocu.Select(String.Empty, String.Empty, DataViewRowState.CurrentRows)

            If Not (ArraRowsSel Is Nothing) AndAlso ArraRowsSel.Length > 0 Then
               For Each x_rowd In ArraRowsSel
                  x_rowd.Delete()
               Next
            End If

            ' Each detail line of the linked document becomes one new grid row, taking its type,
            ' document number and state from that line.
            For Each x_row In BookBODA_REFE.dtDet.Rows

               NewRow = DtDetDocu.NewRow

               NewRow.Item("CODI__TIVI") = x_row.Item("TIVI__TIVI")
               NewRow.Item("NUME_REFA") = x_row.Item("NUME__DOCU")

               NewRow.Item("ESTA__ESTA") = x_row.Item("ESTA__ESTA")
               'Actualización de Cantidad Eventos
               Dim BoAsociadoBODA = New CLS_BookDataset("BODA",
                                            String.Format("WHERE {0}={1}  FOR READ WITH CS",
                                                           "BNCTDENC.SEEN__SEEN", x_row.Item("NUME__DOCU")))

               ' The quantity comes from the header of the BODA document whose SEEN__SEEN equals
               ' the line's NUME__DOCU. That means one extra query for each line.
               NewRow.Item("CANT__CANT") = BoAsociadoBODA.HeaderTable.Rows(0).Item("CANT__CANT")

               IntSubEventos = 0
               ' The subtotal is the unit value TOTA__TOTA / CANT__CANT, rounded to 5 decimals;
               ' for example, 1000 / 3 gives 333.33333. A quantity of zero or less gives 0 and so
               ' avoids dividing by zero.
               If BoAsociadoBODA.HeaderTable.Rows(0).Item("CANT__CANT") > 0 Then
                  IntSubEventos = Math.Round(BoAsociadoBODA.HeaderTable.Rows(0).Item("TOTA__TOTA") / BoAsociadoBODA.HeaderTable.Rows(0).Item("CANT__CANT"), 5)
               End If
               NewRow.Item("SUBTOTAL") = IntSubEventos

               DtDetDocu.Rows.Add(NewRow)

            Next

         End If

         Return True

      Catch ex As Exception
         ' Any failure, such as a missing header row, is shown here. The rows already added stay
         ' in the grid, and the method returns False.
         MsgBox(String.Format("Error !! al ejecutar el evento 'DetallesPedidosCargaAu' : {0}", ex.Message))
      End Try

   End Function

End Class
