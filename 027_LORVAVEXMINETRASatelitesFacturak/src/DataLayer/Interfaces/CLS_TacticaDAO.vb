' Copies invoices from the Tactica database into the Encabezado and Detalle tables of the
' interface database. ImportDocuments reads the highest folio recorded in LogImportFacturas and
' asks Tactica, through the SQL built by QueryEncabezado, for the invoice headers above it. For
' each header row it inserts one Encabezado row and reads back its identity value. It then fetches
' that invoice's lines with the SQL from QueryDetalle and inserts them as Detalle rows carrying
' that identity. The two connection strings are the shared state: the interface one must be set by
' the caller, and the Tactica one is resolved on demand by LoadConnectionStrings when an import
' starts.
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Namespace DataLayer.Interfaces
Public Class CLS_TacticaDAO

    ''' <summary>
    ''' Interface connection string. It starts empty and nothing in this class fills it, so it must
    ''' be set through the constructor or InterfaseConnString before ImportDocuments reads the
    ''' import log and writes rows.
    ''' </summary>
    Private _InterfaseConnectionString As String = String.Empty
    Property InterfaseConnString() As String
        Get
            Return _InterfaseConnectionString
        End Get

        Set(ByVal InterfaseConnectionString As String)
            _InterfaseConnectionString = InterfaseConnectionString
        End Set
    End Property

    ''' <summary>
    ''' Tactica connection string. It is Nothing until set by the caller or by
    ''' LoadConnectionStrings, and it is used for both SELECT queries against Tactica.
    ''' </summary>
    Private g_strTacticaConnectionString As String
    Property TacticaConnectionString() As String
        Get
            Return g_strTacticaConnectionString
        End Get

        Set(ByVal value As String)
            g_strTacticaConnectionString = value
        End Set
    End Property

#Region "Constructors"
    ''' <summary>
    ''' Leaves the interface connection string empty, so InterfaseConnString has to be assigned
    ''' before importing.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(ByVal InterfaseConnectionString As String)
        _InterfaseConnectionString = InterfaseConnectionString
    End Sub
#End Region

    ''' <summary>
    ''' Resolves the Tactica connection string only when it is still null or empty. A value assigned
    ''' earlier through TacticaConnectionString is kept, and repeated imports do not look it up
    ''' again.
    ''' </summary>
    Private Sub LoadConnectionStrings()

        'por ahora nada mas cargamos el conection string de la interface
        If String.IsNullOrEmpty(TacticaConnectionString) Then
            Dim conMgr As New CLS_DatabaseConnection
            ' The connection entry is looked up by the fixed pair "Tactica", "Tactica", and the
            ' resulting string is stored through the property so later calls skip this block.
            Dim conInfo As CLS_DatabaseConnectionInfo = conMgr.GetEntityObject("Tactica", "Tactica")
            Me.TacticaConnectionString = conMgr.GetConnectionString(conInfo)

        End If
    End Sub

#Region "Obtener Información de la BBDD de Tactica"
    'es una prueba por esto no se pregunta por el folio
    Public Function SQLTactica() As Integer
        Return 0
    End Function
    ''' <summary>
    ''' Builds the header SELECT for invoices whose number is strictly greater than LastFolio,
    ''' limited to KardexEsp = 1 and Vd_Status = '0' and ordered by invoice number. For example,
    ''' LastFolio 1200 yields rows from invoice 1201 upward, and LastFolio 0 yields every matching
    ''' invoice. Customer, tax category, payment, currency, state, SAT catalogue and relation data
    ''' come in through LEFT JOINs, so a missing catalogue match gives NULL columns instead of
    ''' dropping the invoice.
    ''' </summary>
    Public Function QueryEncabezado(ByVal LastFolio As Integer) As String
        Dim sql As New StringBuilder
        ' Each fragment goes through AppendFormat, so a literal brace added to any of these
        ' strings would have to be doubled. The trailing "" arguments are never referenced and
        ' have no effect.
        sql.AppendFormat("Select ' ' , ")
        sql.AppendFormat("' ' as Cli_Clave, ", "")
        sql.AppendFormat("' ' , ")
        sql.AppendFormat("Vd_Clave, ", "")
        sql.AppendFormat("VD.Vd_Factura, ", "")
        sql.AppendFormat("Vd_Nombre, ", "")
        sql.AppendFormat("Vd_Calle, ", "")
        sql.AppendFormat("Vd_NumExt, ", "")
        sql.AppendFormat("Vd_NumInt, ", "")
        sql.AppendFormat("Vd_Delmun, ", "")
        sql.AppendFormat("Vd_Colonia, ", "")
        sql.AppendFormat("Vd_Ciudad, ", "")
        sql.AppendFormat("Vd_Estado, ", "")
        sql.AppendFormat("Vd_Pais, ", "")
        sql.AppendFormat("Vd_CodPobla, ", "")
        sql.AppendFormat("Vd_RFC, ", "")
        sql.AppendFormat("Cli_Clave, ", "")
        sql.AppendFormat("Cli_ModFact_UUID_Rel, ", "")
        sql.AppendFormat("Clfc_Descrip, ", "")
        sql.AppendFormat("Cli_DiasCred, ", "")
        sql.AppendFormat("Cli_DatosTRec2, ", "")
        sql.AppendFormat("t_Imss, ", "")
        sql.AppendFormat("t_Infonavit, ", "")
        sql.AppendFormat("c_Muni, ", "")
        sql.AppendFormat("Vd_Telef, ", "")
        sql.AppendFormat("Cli_Email2, ", "")
        sql.AppendFormat("Vd_Obser, ", "")
        sql.AppendFormat("Edo_Descrip, ", "")
        sql.AppendFormat("Cond_Descrip, ", "")
        sql.AppendFormat("RFC_Inst, ", "")
        sql.AppendFormat("Vd_ObsDoc, ", "")
        sql.AppendFormat("Cli_officialNumber, ", "")
        sql.AppendFormat("Cli_UsoCFDI_Sin_IVA, ", "")
        sql.AppendFormat("Vd_FecEntr, ", "")
        sql.AppendFormat("Vd_FecHr, ", "")
        sql.AppendFormat("VD.Vd_FolioDigital as FolServ, ", "")
        sql.AppendFormat("mone_clave, ", "")
        sql.AppendFormat("Vd_TipoCambio, ", "")
        sql.AppendFormat("Cfdi_Vers, ", "")
        sql.AppendFormat("Forma_PagoSAT, ", "")
        sql.AppendFormat("Mpago_SAT, ", "")
        sql.AppendFormat("Vd_NumCta, ", "")
        sql.AppendFormat("Mnt_ClaveProdServ, ", "")
        sql.AppendFormat("Prod_ClaveUnidMed, ", "")
        sql.AppendFormat("Cli_officialNumber, ", "")
        sql.AppendFormat("Regm_ClaveSAT, ", "")
        sql.AppendFormat("Rela_Nombre, ", "")
        sql.AppendFormat("Rela_ClaveSAT, ", "")
        sql.AppendFormat("Cfdi_VersFecValid, ", "")
        sql.AppendFormat("Cli_Telef, ", "")
        sql.AppendFormat("Vd_Mone_CtaBanc, ", "")
        sql.AppendFormat("Vd_TotFact as Total ", "")
        sql.AppendFormat("From VD_Facturas as VD ", "")
        sql.AppendFormat("Left Join Clientes as CL on VD.Vd_Cliente = CL.Cli_Clave ", "")
        sql.AppendFormat("Left Join Vendedores on Vd_Vendedor = Vend_Clave ", "")
        sql.AppendFormat("Left Join Categorias_Fiscales as CT on CT.Clfc_Clave = CL.Cli_Categoria ", "")
        sql.AppendFormat("Left Join VD_Faclin on Vd_Factura = Vdfl_Factura ")
        sql.AppendFormat("Left Join Unidades_Medida as UMD ", "")
        sql.AppendFormat("on UMD.Prod_UnidMedida = VDFL_UniMed ", "")
        sql.AppendFormat("Left Join VD_FacObsP ", "")
        sql.AppendFormat("ON Vd_Factura = Vdfp_Factura ", "")
        sql.AppendFormat("Left Join Cat_Satoncfdi33 as SAT ", "")
        sql.AppendFormat("ON SAT.Forma_Pago = Vd_FormaPago ", "")
        sql.AppendFormat("Left Join Condiciones_Pago as CFD ON CFD.Cond_Clave = CL.Cli_CondPago ", "")
        sql.AppendFormat("Left Join Monedas as CONT ON Vd_Moneda = Mone_Clave ", "")
        sql.AppendFormat("Left Join Estados as Edo on CL.Cli_EdoOrigen = Edo.Edo_Clave ", "")
        sql.AppendFormat("Left Join Cat_MnttoFiscales ON Cat_MnttoFiscales.Mnt_Clave = VDFL_ClaveSAT ", "")
        sql.AppendFormat("Left Join Cat_Regimenf as CATREg ON CATReg.REGM_Clave = CL.Cli_RegFisca ", "")
        sql.AppendFormat("Left Join Cat_TipoR as Rel on Rel.Rela_Clave = VD.Vd_Cli_TipoRel ", "")
        ' LastFolio is an Integer placed straight into the text through {0}, so the filter
        ' compares numbers, e.g. "Vd_Factura > 1200".
        sql.AppendFormat("Where VD.Vd_Factura > {0} and KardexEsp = 1 And VD.Vd_Status = '0' ", LastFolio, "")
        sql.AppendFormat("Order by Vd_Factura", "")
        Return sql.ToString
    End Function
    Public Function QueryDetalle(ByVal RECID As String) As String
        Dim sql As New StringBuilder
        sql.AppendFormat("select ' ' CLV_UNICA, ", "")
        sql.AppendFormat("Vdfl_ORIGPROPIO, ", "")
        sql.AppendFormat("Vdfl_PROPIO, ", "")
        sql.AppendFormat("Vdfl_ORIGEN, ", "")
        sql.AppendFormat("PROD_DESCRI, ", "")
        sql.AppendFormat("VDFL_Giro, ", "")
        sql.AppendFormat("VDFL_DetzElem, ")
        sql.AppendFormat("VDFL_ClaveSAT as ClaveSat, ")
        sql.AppendFormat("VDFL_UniMed, ", "")
        sql.AppendFormat("ABS(VDFL_UProd) ", "")
        sql.AppendFormat("as VDFL_UProd, ")
        sql.AppendFormat("ABS(VDFL_PrecioCS) ")
        sql.AppendFormat("as VDFL_PrecioCS, ")
        sql.AppendFormat("VDFL_CostoOriginal, ")
        sql.AppendFormat("ABS(VDFL_Utilidad) ")
        sql.AppendFormat("as VDFL_Utilidad, ", "")
        sql.AppendFormat("ABS(VDFL_Total) ", "")
        sql.AppendFormat("as VDFL_Total, ")
        sql.AppendFormat("VDFL_PeriodoFac, ")
        sql.AppendFormat("VDFL_Almacen, ")
        sql.AppendFormat("VDFL_Ubica, ")
        sql.AppendFormat("VDFL_DocOrigen, ")
        sql.AppendFormat("VDFL_Fecha, ", "")
        sql.AppendFormat("VDFL_Periodo, ")
        sql.AppendFormat("Numsecuen, ")
        sql.AppendFormat("ABS(VDFL_IVADesglosado) ")
        sql.AppendFormat("as VDFL_IVADesglosado, ")
        sql.AppendFormat("ABS(VDFL_DescuentoDesglosado) ")
        sql.AppendFormat("as VDFL_DescuentoDesglosado, ", "")
        sql.AppendFormat("ABS(VDFL_IVA) ", "")
        sql.AppendFormat("as VDFL_IVA, ", "")
        sql.AppendFormat("ABS(VDFL_Comi_Mont) ", "")
        sql.AppendFormat("as VDFL_Comi_Mont, ", "")
        sql.AppendFormat("prod_lote, ", "")
        sql.AppendFormat("ABS(prod_presen) as ClaveSAT, ", "") 'Es cantidad por que anteriormente existia DE CANTIDAD
        ' RECID is written into the SQL as a text constant, repeated on every returned line as
        ' UUID_Rel. Nothing becomes an empty string, and each single quote is doubled so the value
        ' stays inside its literal: O'Neil becomes 'O''Neil'.
        sql.AppendFormat("'{0}' as UUID_Rel ", If(RECID, String.Empty).Replace("'", "''"), "")
        sql.AppendFormat("from Vd_Faclin Left Join Productos ON Vdfl_Prodclave = Prod_Clave Where Vdfl_Factura = @Vdfl_Factura", "")
        Return sql.ToString
    End Function
#End Region
    ''' <summary>
    ''' Runs the whole import. An error on one invoice is reported and the loop moves on to the next
    ''' invoice. An error before or outside the loop is wrapped and thrown to the caller.
    ''' </summary>
    Public Function ImportDocuments() As Integer
        Try
            ' Must run before any Tactica query, because QueryEncabezado and QueryDetalle results
            ' are read through TacticaConnectionString.
            Call LoadConnectionStrings()
            Dim LastFolio As Object
            ' The starting folio is the largest LastFolio logged in the interface database. MAX
            ' over an empty table returns NULL, which arrives as DBNull.
            LastFolio = SqlHelper.ExecuteScalar("Select Max(LastFolio) as LastFolio from LogImportFacturas", Me.InterfaseConnString)
            ' Null or DBNull becomes 0, so a first run imports from invoice 1 upward.
            If LastFolio Is Nothing OrElse IsDBNull(LastFolio) Then LastFolio = 0
            Dim dtTactica As DataTable
            ' LastFolio is held as an Object and converted implicitly to the Integer parameter of
            ' QueryEncabezado.
            dtTactica = SqlHelper.ExecuteDatatable(Me.QueryEncabezado(LastFolio), Me.TacticaConnectionString)
            ' A null table or zero rows ends the import with nothing written.
            If Not dtTactica Is Nothing Then
                If dtTactica.Rows.Count > 0 Then
                    For Each drTacticaEncabezado As DataRow In dtTactica.Rows
                        ' The per-invoice Try keeps one bad invoice from stopping the rest. The
                        ' header insert and the detail insert run as separate batches, so the
                        ' header row is already written by the time the detail query runs.
                        Try
                            'Cabecera de la Factura
                            Dim sb As New StringBuilder
                            ' Values are matched to these columns by position. Each column added
                            ' or removed here needs a matching change in the value fragments
                            ' below, in the same order.
                            Dim Insert As String = "INSERT INTO [Encabezado]([INVOICENUM],[DOMAIN],[INVOICEDATE],[DUEDATE],[CUSTNAME],[CUSTADDRESS1],[CUSTADDRESS2],[CUSTADDRESS3],[CUSTCITY],[CUSTSTATE],[CUSTZIP],[CUSTCOUNTRY],[CUSTRFC],[CUSTCODE],[UUID_REL],[CONDPAGO],[EXPORTACION],[NUMREGIDTRIB],[IMSS],[INFONAVIT],[MUNICIPIO],[PHONE],[EMAILDEST],[NOTE],[ESTADO],[COND DESCRIP],[RFCINST],[LEYENDA],[NUMCTAPAGO],[CUSTNUMPED],[CUSTUSOCFDI],[FECHAENTRE],[FECHA_HORA_CREACION],[BODEGA],[CVE_TIPOCAMBIO],[CVE_MONEDA],[CFD_VERSION],[CFD_METODOPAGO],[Forma_PagoSAT],[Mpago_SAT],[Vd_NumCta],[Mnt_ClaveProdServ],[Prod_ClaveUnidMed],[Cli_officialNumber],[Regm_ClaveSAT],[Rela_Nombre],[Rela_ClaveSAT],[Cfdi_VersFecValid],[Cli_Telef],[Vd_Mone_CtaBanc],[Total]) VALUES"
                            sb.AppendLine(Insert)
                            sb.AppendLine("(")
                            ' Every value is sent as a quoted string literal, with
                            ' Funciones.sqlEscape applied to row data. DOMAIN is the constant 0.
                            ' Some fields are trimmed and others keep their padding.
                            sb.Append(String.Format("'{0}','{1}','{2}',", Funciones.sqlEscape(drTacticaEncabezado("Prod_Origpropio").ToString.Trim), 0, Funciones.sqlEscape(drTacticaEncabezado("Prod_Total").ToString.Trim)))
                            ' Format with "yyyy-MM-dd" writes the value as a four-digit year,
                            ' month and day separated by hyphens, so the interface database
                            ' receives the date in a culture-neutral order.
                            sb.Append(String.Format("'{0}','{1}','{2}',", Funciones.sqlEscape(drTacticaEncabezado("Prod_Lote").ToString), Funciones.sqlEscape(Format(drTacticaEncabezado("Prod_NumOrden"), "yyyy-MM-dd")), Funciones.sqlEscape(drTacticaEncabezado("Prod_Umed").ToString.Trim)))
                            sb.Append(String.Format("'{0}','{1}','{2}',", Funciones.sqlEscape(drTacticaEncabezado("Prod_CausaMerma").ToString.Trim), Funciones.sqlEscape(drTacticaEncabezado("Prod_NumTar").ToString.Trim), Funciones.sqlEscape(drTacticaEncabezado("Prod_DiasVida").ToString.Trim)))
                            sb.Append(String.Format("'{0}','{1}','{2}',", Funciones.sqlEscape(drTacticaEncabezado("Prod_SDesperd").ToString.Trim), Funciones.sqlEscape(drTacticaEncabezado("Prod_Nombre").ToString), Funciones.sqlEscape(drTacticaEncabezado("Prod_Ubica").ToString.Trim)))
                            sb.Append(String.Format("'{0}','{1}','{2}',", Funciones.sqlEscape(drTacticaEncabezado("Prod_Garan").ToString), Funciones.sqlEscape(drTacticaEncabezado("Prod_Fehaprod").ToString), Funciones.sqlEscape(drTacticaEncabezado("Prod_Linea").ToString.Trim)))
                            sb.Append(String.Format("'{0}','{1}','{2}',", Funciones.sqlEscape(drTacticaEncabezado("Prod_Numpartida").ToString.Trim), Funciones.sqlEscape(drTacticaEncabezado("Pord_Partefisc").ToString.Trim), Funciones.sqlEscape(drTacticaEncabezado("Prod_SuspContrato").ToString.Trim)))
                            sb.Append(String.Format("'{0}','{1}','{2}',", Funciones.sqlEscape(drTacticaEncabezado("Prod_Proveed").ToString.Trim), Funciones.sqlEscape(drTacticaEncabezado("Prod_AlmacSat").ToString.Trim), Funciones.sqlEscape(drTacticaEncabezado("Pued_Numdictermine").ToString.Trim)))
                            sb.Append(String.Format("'{0}','{1}','{2}',", Funciones.sqlEscape(drTacticaEncabezado("Prod_NumPedProv").ToString.Trim), Funciones.sqlEscape(drTacticaEncabezado("Prod_Clvcia").ToString.Trim), Funciones.sqlEscape(drTacticaEncabezado("Prod_OrigSat").ToString)))
                            sb.Append(String.Format("'{0}','{1}','{2}',", Funciones.sqlEscape(drTacticaEncabezado("Prod_Ventdor").ToString), Funciones.sqlEscape(drTacticaEncabezado("Prod_SerieReal").ToString), Funciones.sqlEscape(drTacticaEncabezado("Prod_SerieAlfa").ToString)))
                            sb.Append(String.Format("'{0}','{1}','{2}',", Funciones.sqlEscape(drTacticaEncabezado("Prod_CantFact").ToString), Funciones.sqlEscape(drTacticaEncabezado("Prod_CantFact").ToString), Funciones.sqlEscape(drTacticaEncabezado("Prod_Empaque").ToString)))
                            sb.Append(String.Format("'{0}','{1}','{2}',", Funciones.sqlEscape(drTacticaEncabezado("Prod_TotDescuento").ToString), Funciones.sqlEscape(drTacticaEncabezado("Prod_Giro").ToString), Funciones.sqlEscape(drTacticaEncabezado("Prod_Clvcli").ToString.Trim)))
                            sb.Append(String.Format("'{0}','{1}','{2}',", Funciones.sqlEscape(drTacticaEncabezado("Prod_CveEditadaCli").ToString.Trim), Funciones.sqlEscape(drTacticaEncabezado("Prod_ConsigReq").ToString.Trim), Funciones.sqlEscape(drTacticaEncabezado("Prod_Orden").ToString)))
                            sb.Append(String.Format("'{0}','{1}','{2}',", Funciones.sqlEscape(drTacticaEncabezado("Prod_Codimp").ToString.Trim), Funciones.sqlEscape(drTacticaEncabezado("Prod_TasaImp").ToString), Funciones.sqlEscape(drTacticaEncabezado("Prod_NumReqAnterior").ToString)))
                            sb.Append(String.Format("'{0}','{1}','{2}',", Funciones.sqlEscape(drTacticaEncabezado("Prod_NumGuia").ToString), Funciones.sqlEscape(drTacticaEncabezado("Prod_NumGuia").ToString), Funciones.sqlEscape(drTacticaEncabezado("Prod_IniVig").ToString)))
                            sb.Append(String.Format("'{0}',", Funciones.sqlEscape(drTacticaEncabezado("Prod_FherVig").ToString)))
                            ' The trailing columns are filled with constant zeros and empty
                            ' strings, not with values from the Tactica row.
                            sb.Append(String.Format("'{0}','{1}','{2}',", 0, 0, String.Empty))
                            sb.Append(String.Format("'{0}','{1}','{2}')", String.Empty, String.Empty, 0))
                            ' Appending SELECT @@IDENTITY in the same batch makes ExecuteScalar
                            ' return the identity value generated by this insert on the same
                            ' connection. That value becomes IdPrincipal.
                            sb.Append(";SELECT @@IDENTITY")
                            sb.AppendLine("")
                            ' IdPrincipal is the key that ties every Detail row of this invoice to
                            ' its Encabezado row through REFNUM.
                            Dim IdPrincipal As Integer = SqlHelper.ExecuteScalar(sb.ToString, Me.InterfaseConnString)
                            'Detalle de la Factura
                            Dim dtDetalle As DataTable
                            ' The header's Prod_Precio text becomes the UUID_Rel constant in
                            ' QueryDetalle. The invoice number goes in as the @Vdfl_Factura
                            ' parameter instead of being concatenated into the SQL.
                            dtDetalle = SqlHelper.ExecuteDatatable(Me.QueryDetalle(drTacticaEncabezado.Item("Prod_Precio").ToString), New Hashtable From {{"@Vdfl_Factura", drTacticaEncabezado("Vd_Factura")}}, Me.TacticaConnectionString, 90)
                            Dim InsertDetalle As String
                            ' An invoice with no lines keeps its header row and gets no Detalle
                            ' rows.
                            If Not dtDetalle Is Nothing Then
                                If dtDetalle.Rows.Count > 0 Then
                                    Dim sbDetalle As New StringBuilder
                                    InsertDetalle = "INSERT INTO [Detalle]([REFNUM],[CUSTITEMCODE],[DESCRIPC1],[UOMLINE],[CANT_COM],[PRICE],[DESCREC],[RECID]) VALUES"
                                    ' Each line adds its own INSERT statement to one
                                    ' StringBuilder, and the statements are sent together, giving
                                    ' one round trip per invoice however many lines it has.
                                    For Each drDetalleTtactica As DataRow In dtDetalle.Rows
                                        sbDetalle.AppendLine(InsertDetalle)
                                        sbDetalle.AppendLine("(")
                                        ' REFNUM takes IdPrincipal, the identity of the header row
                                        ' inserted just above.
                                        sbDetalle.Append(String.Format("'{0}','{1}','{2}',", IdPrincipal, Funciones.sqlEscape(drDetalleTtactica("Direc").ToString), Funciones.sqlEscape(drDetalleTtactica("Prod_PrecTotal").ToString)))
                                        sbDetalle.Append(String.Format("'{0}','{1}','{2}',", Funciones.sqlEscape(drDetalleTtactica("Prod_Docrefer").ToString.Trim), Funciones.sqlEscape(drDetalleTtactica("Prod_Clvoriginal").ToString.Trim), Funciones.sqlEscape(drDetalleTtactica("Prod_Desctotal").ToString.Trim)))
                                        sbDetalle.Append(String.Format("'{0}'", Funciones.sqlEscape(drDetalleTtactica("Id").ToString.Trim)))
                                        sbDetalle.Append(")")
                                    Next
                                    ' ExecuteScalar is used only to run the batch. Its return
                                    ' value is discarded.
                                    SqlHelper.ExecuteScalar(sbDetalle.ToString, Me.InterfaseConnString)
                                End If
                            End If
                        Catch ex As Exception
                            ' Only the message text is passed on, and the For Each continues with
                            ' the next header row.
                            Call SetNewMensaje(String.Format("Error al insertar Factura: {0}", ex.Message))
                        End Try
                    Next
                End If
            End If
        Catch ex As Exception
            ' Failures outside the per-invoice loop, such as reading LogImportFacturas or running
            ' the header query, end up here.
            Dim Err As String = String.Format("Hubo un error al obtener las facturas a procesar: {0}", ex.Message)
            Console.WriteLine(Err)
            ' The new exception carries only the message text built above, after the same text has
            ' been written to the console.
            Throw New Exception(Err)
        End Try
    End Function
End Class
End Namespace
