' Validates an invoice before it is posted to the ledger and builds the first line of its journal
' entry. Each of the three validators returns an empty string when its check passes, or a Spanish
' message describing the first problem it finds. Two of them register a missing client or product
' during the check, so a later run can find the record. InsertaCargo reads the invoice row, the
' shared ConfigGralCxCInfo settings and the class members IdCapturaContable and versPoliza. It
' converts the amount according to the currency policy and returns a filled CLS_PolizaInfo, with
' GetIdGuardata supplying the external document id.
Imports System.Data
Imports System.Data.SqlClient
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.Funciones
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Sinf
Imports Cls_Catalogos_Defecto_ED = LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.DefaultBooks
Imports Cls_Catalogos_Defecto_EO = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports Cls_Documento_EO = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_Book_Document
Imports Clsgral_ED = LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.Sistema
Imports Cls_Sinf_EO = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Sinf
Imports Cls_ACID_ED = LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.Administration
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Sinf

Namespace BusinessLayer.Procesos
Partial Public Class CLS_ContabilizaBAL

    ''' <summary>
    ''' Returns a message only when the invoice carries a nonzero AsientoDerechoCobrar amount and no
    ''' account key for that tax is configured. A DBNull amount counts as 0, so it passes.
    ''' </summary>
    Protected Function Valida_ImpDerecho(ByVal RowFactura As DataRow) As String

        Try

            ' IIf turns a DBNull amount into 0 before CDbl, so a missing value never needs the
            ' configured account.
            If CDbl(IIf(IsDBNull(RowFactura("AsientoDerechoCobrar")), 0, RowFactura("AsientoDerechoCobrar"))) <> 0 Then
                If String.IsNullOrEmpty(ConfigGralCxCInfo.CveCtaImpDerecho) Then
                    Return "No está configurada la cuenta Contable para Impuestos por Derecho a Cobrar"
                End If
            End If

            Return String.Empty
        Catch ex As Exception
            ' Any failure is rethrown as a plain Exception that carries only the original message
            ' text.
            Throw New Exception(String.Format("Ocurrió un error al validar el impuesto por Derech:" & vbCrLf & "{0}", ex.Message))
        End Try

    End Function

    ''' <summary>
    ''' Finds the receiver's ledger account and checks it. If the receiver is not registered, it
    ''' creates a minimal client record from the invoice row and returns a message instead of an
    ''' empty string.
    ''' </summary>
    Protected Function Valida_CuentaCliente(rowFactura As DataRow) As Object
        Try
            Dim CveCtaContable As String = String.Empty
            ' CStr throws on a DBNull RFC, and the catch below then wraps that error.
            Dim ContribuyenteRFC As String = CStr(rowFactura("RFCReceptor"))

            ' Obtener la cuenta del Emisor en la factura
            Dim NumCtaCliente As Integer = If(IsDBNull(rowFactura("NumCtaClienteCVePais")), 0, CInt(rowFactura("NumCtaClienteCVePais")))

            ' Construir la condición del filtro
            Dim BookDocCondicion As String = String.Empty
            ' Single quotes are doubled so the RFC cannot break the filter text. For example,
            ' number 15 gives "DirFiscalRFC = 'X' and Cve = 15".
            If NumCtaCliente = 0 Then
                BookDocCondicion = String.Format("DirFiscalRFC = '{0}'", ContribuyenteRFC.Replace("'", "''"))
            Else
                BookDocCondicion = String.Format("DirFiscalRFC = '{0}' and Cve = {1}", ContribuyenteRFC.Replace("'", "''"), NumCtaCliente)
            End If

            'Verifica si ya existe un Contribuyente registrado en el sistema con ese Numero de Cuenta para no generar una clave nueva.
            Dim searchDs = New CLS_BookDataset("CF_Proc_CuentaCliente", BookDocCondicion)
            ' Only the first matching row is used when several clients share the RFC.
            If searchDs.HeaderTable IsNot Nothing AndAlso searchDs.HeaderTable.Rows.Count > 0 Then
                ' A client that exists but has no account yields an empty key and falls into the
                ' "not found" message below.
                CveCtaContable = searchDs.HeaderTable.Rows(0)("CveCtaContable").ToString.Trim
            Else
                'En caso de que el Contribuyente no exista se guardara uno de forma automática con la información mínima requerida para poder usar el sistema.
                Dim CLS_Cliente = New Client
                ' Every address and contact field falls back to an empty string when the column is
                ' DBNull. This way Save always receives strings.
                Dim Cliente As New CLS_ClientInfo With { _
                                       .RFC = If(IsDBNull(rowFactura("RFCReceptor")), String.Empty, rowFactura("RFCReceptor")), _
                                       .RazonSocial = If(IsDBNull(rowFactura("Razonsocialreceptor")), String.Empty, rowFactura("Razonsocialreceptor")), _
                                       .NombreComercial = If(IsDBNull(rowFactura("Name")), String.Empty, rowFactura("Name")), _
                                       .Calle = If(IsDBNull(rowFactura("ReceptorCalleCalle")), String.Empty, rowFactura("ReceptorCalleCalle")), _
                                       .NoExterior = If(IsDBNull(rowFactura("ReceptorCalleNumeroExterior")), String.Empty, rowFactura("ReceptorCalleNumeroExterior")), _
                                       .NoInterior = If(IsDBNull(rowFactura("ReceptorCalleNumeroInterior")), String.Empty, rowFactura("ReceptorCalleNumeroInterior")), _
                                       .Colonia = If(IsDBNull(rowFactura("ReceptorCalleColonia")), String.Empty, rowFactura("ReceptorCalleColonia")), _
                                       .Localidad = If(IsDBNull(rowFactura("ReceptorCalleLocalidad")), String.Empty, rowFactura("ReceptorCalleLocalidad")), _
                                       .Municipio = If(IsDBNull(rowFactura("ReceptorCalleMunicipio")), String.Empty, rowFactura("ReceptorCalleMunicipio")), _
                                       .Estado = If(IsDBNull(rowFactura("ReceptorCalleEstado")), String.Empty, rowFactura("ReceptorCalleEstado")), _
                                       .Pais = If(IsDBNull(rowFactura("ReceptorCallePais")), String.Empty, rowFactura("ReceptorCallePais")), _
                                       .CodigoPostal = If(IsDBNull(rowFactura("ReceptorCalleCodigoPostal")), String.Empty, rowFactura("ReceptorCalleCodigoPostal")), _
                                       .Email = If(IsDBNull(rowFactura("EmailReceptor")), String.Empty, rowFactura("EmailReceptor")) _
                                   }
                ' CveCtaContable stays empty after the save, so this call still returns the "will
                ' be created" message. A later call finds the new client through the search above.
                CLS_Cliente.Save(Cliente)
            End If
            'Obtiene la Cuenta Contable
            'función [si es cadena vacia, no hay relación con una cuenta del catalogo de cuentas -> debe estar dada de alta en el y viceversa, la cuenta mayor (Ej1203) debe existir, pero SOLO como no Movimiento]
            If CveCtaContable = String.Empty Then
                ' The message is returned, not thrown, so the caller decides whether to stop.
                Return "No se ha encontrado el cliente, se creara en la siguiente poliza"
            Else
                ' GetCuentaInfo can return Nothing or an Id of 0 or less, and both count as a
                ' missing account.
                Dim ctaC = New CLS_CuentaContableBAL With {.ConnectionString = ConnectionString}.GetCuentaInfo(CveCtaContable)
                If ctaC IsNot Nothing AndAlso ctaC.Id > 0 Then
                    ' Only accounts whose NivelSum is 8 are accepted as the receivables account.
                    If ctaC.NivelSum <> 8 Then
                        Return "No es del nivel de cta mayor CxC-Clientes, favor de verificar en la captura del cliente"
                    End If
                Else
                    Return "No existe la cuenta contable de CxC-Clientes"
                End If
                Return String.Empty
            End If

        Catch ex As Exception
            Throw New Exception(String.Format("Ocurrió un error al buscar la cuenta del Cliente:" & vbCrLf & "{0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Checks each detail line of the invoice in two passes. The first pass registers any product
    ''' code not yet on file. The second confirms every code maps to an existing account with
    ''' NivelSum 8 and stops at the first failure.
    ''' </summary>
    Protected Function valida_ConceptosFactura(ByVal FacturaBookDocument As CLS_Book_Document) As String

        Dim rowFactura As DataRow
        Dim ctaContableInfo As CLS_CuentaContableInfo
        Dim DatosDs As CLS_BookDataset
        Dim DatosCveCtaContble As String
        Dim CveProducto As String
        Dim searchDs As CLS_BookDataset
        Dim CveCtaContable As String

        Dim Res As String = String.Empty

        Try

            'REVISA LA EXISTENCIA DE LA CUENTA CONTABLE DE Ct Mayor y/o cta (NO MOVIMIENTO) SINO EXISTE SE GENERA.
            If FacturaBookDocument.dtDet IsNot Nothing AndAlso FacturaBookDocument.dtDet.Rows.Count > 0 Then
                ' First pass: only products missing from CF_Proc_CuentaConceptoProd are saved. The
                ' account found in DatosCveCtaContble is not used later.
                For Each rowFactura In FacturaBookDocument.dtDet.Rows
                    ' A DBNull identifier becomes an empty code, which is then searched and, if
                    ' absent, saved as a product with an empty code.
                    CveProducto = If(IsDBNull(rowFactura("CFD_NoIdentificacion")), String.Empty, rowFactura("CFD_NoIdentificacion").ToString)
                    DatosDs = New CLS_BookDataset("CF_Proc_CuentaConceptoProd", String.Format("Code = '{0}'", CveProducto.Replace("'", "''")))
                    If DatosDs.HeaderTable IsNot Nothing AndAlso DatosDs.HeaderTable.Rows.Count > 0 Then
                        DatosCveCtaContble = DatosDs.HeaderTable.Rows(0)("CveCtaContable").ToString.Trim
                    Else 'Si no esta dado de alto el codigo del Concepto--Producto-- se De alta un Producto Simple con las cuentas contables capturadas
                        Dim CLS_ConceptoProd As New CLS_ProductBAL
                        ' A product created here has only a code, description and name. It
                        ' therefore has no account yet, and the second pass reports it.
                        Dim ConceptoProd As New CLS_ProductInfo With { _
                                               .Code = If(IsDBNull(rowFactura("CFD_NoIdentificacion")), String.Empty, rowFactura("CFD_NoIdentificacion")), _
                                               .Description = If(IsDBNull(rowFactura("CFD_Descripcion")), String.Empty, rowFactura("CFD_Descripcion")), _
                                               .Name = If(IsDBNull(rowFactura("CFD_Descripcion")), String.Empty, rowFactura("CFD_Descripcion"))}
                        CLS_ConceptoProd.Save(ConceptoProd)
                    End If
                Next

                ' Second pass: the search is repeated after the inserts, so newly saved products
                ' are seen with whatever account they were given.
                For Each rowFactura In FacturaBookDocument.dtDet.Rows
                    CveProducto = If(IsDBNull(rowFactura("CFD_NoIdentificacion")), String.Empty, rowFactura("CFD_NoIdentificacion").ToString)
                    searchDs = New CLS_BookDataset("CF_Proc_CuentaConceptoProd", String.Format("Code = '{0}'", CveProducto.Replace("'", "''")))
                    ' The key is reset each iteration so a previous line's account is never
                    ' reused.
                    CveCtaContable = String.Empty

                    If searchDs.HeaderTable IsNot Nothing AndAlso searchDs.HeaderTable.Rows.Count > 0 Then
                        CveCtaContable = searchDs.HeaderTable.Rows(0)("CveCtaContable").ToString.Trim
                    End If

                    ' Res keeps the first failure only, because every failure path leaves the loop
                    ' with Exit For.
                    If CveCtaContable = String.Empty Then
                        Res = "El concepto (" & CveProducto & ") no tiene configurada una cuenta de contabilidad."
                        Exit For
                    Else
                        'SI YA SE ENCONTRO LA CTA MAYOR (Ej. 5101), PUEDE HABER UN REGISTRO DADO DE ALTA
                        ctaContableInfo = New CLS_CuentaContableBAL With {.ConnectionString = ConnectionString}.GetCuentaInfo(CveCtaContable)
                        If ctaContableInfo IsNot Nothing AndAlso ctaContableInfo.Id > 0 Then
                            If ctaContableInfo.NivelSum <> 8 Then
                                Res = "El concepto (" & CveProducto & ") no es del un nivel valido (8), revisa la configuración."
                                Exit For
                            End If
                        Else
                            Res = "El concepto (" & CveProducto & ") no tiene una cuenta de contabilidad valida."
                            Exit For
                        End If
                    End If
                Next
            Else
                ' An invoice with a null or empty detail table fails with this message instead of
                ' passing silently.
                Res = "La factura no tiene conceptos capturados, revisar el xml"
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return Res
    End Function

    ''' <summary>
    ''' Builds one journal line for the invoice, with TipoMovto "C" or "D" choosing the reference
    ''' text. StatusFactura "CANCELADA" (case-insensitive) switches the amount from Cargo to Credito
    ''' and dates the line by CancelacionFecha. For any other TipoMovto, the reference, movement
    ''' type and amount are not assigned here.
    ''' </summary>
    Protected Function InsertaCargo(ByVal TipoMovto As String, ByVal StatusFactura As String, ByVal rowFactura As DataRow, ByVal CveCtaContable As String, _
                                    ByVal FolioPoliza As Long, Optional ByVal CveDepartamentoContable As String = "", _
                                    Optional ByVal ConceptoServicio As String = "", Optional ByVal FHAFacturaOriginalRefact As Date = Nothing) As CLS_PolizaInfo

        'Primera Linea de la Poliza
        Dim PolizaInfo As CLS_PolizaInfo
        ' PolizaInfo and PolizaInfoExt point to the same object, so writes through either name
        ' land in the returned instance.
        Dim PolizaInfoExt As CLS_PolizaInfo

        Try
            PolizaInfoExt = New CLS_PolizaInfo()
            PolizaInfo = PolizaInfoExt

            ' These default search keys are replaced with "1120" further down when the invoice is
            ' cancelled.
            PolizaInfo.CveBusqueda1 = "1117"
            PolizaInfo.CveBusqueda2 = "1117"

            PolizaInfo.Estatus = "O"
            PolizaInfo.CveCtaContable = CveCtaContable

            ' Blank or whitespace department keys fall back to the default department constant.
            PolizaInfo.CveDepartamento = If(String.IsNullOrWhiteSpace(CveDepartamentoContable), Cls_Catalogos_Defecto_ED.CLS_DepartmentBAL.DEF_DEPARTMENT_KEY, CveDepartamentoContable)

            PolizaInfo.EstatusDet = 0

            ' Descripcion de la Cuenta ----
            Dim ctaContableInfo As CLS_CuentaContableInfo = New CLS_CuentaContableBAL().GetCuentaInfo(CveCtaContable)
            'get Nombre de Cuenta 
            PolizaInfo.DescripCuenta = ctaContableInfo.Descripcion

            Select Case TipoMovto.Trim.ToUpper
                Case "C" 'Credito
                    ' Reference text is cut to 150 characters, and the "C" text separates folio
                    ' and name with "/".
                    PolizaInfo.ReferenciaMovto = Funciones.StringLimit("CPTO X CXP FACT: " & rowFactura("CFD_Serie") & rowFactura("CFD_Folio") & "/" & rowFactura("Name"), 150, Nothing)
                    PolizaInfo.NumReferencia = CStr(rowFactura("CFD_Folio"))
                    PolizaInfo.TipoMovimiento = "C"
                Case "D" 'Debito
                    PolizaInfoExt.ReferenciaMovto = Funciones.StringLimit("ANULACION DEL CPTO X CXC FACT:" & rowFactura("CFD_Serie") & rowFactura("CFD_Folio") & rowFactura("Name"), 150, Nothing)
                    PolizaInfo.NumReferencia = CStr(rowFactura("CFD_Folio"))
                    PolizaInfo.TipoMovimiento = "D"
            End Select

            ' The invoice date is set first and overwritten by the cancellation date for cancelled
            ' invoices.
            PolizaInfo.FechaPoliza = CDate(rowFactura("CFD_Fecha"))
            ' En caso de Cancelaciones
            If String.Compare(StatusFactura, "CANCELADA", True) = 0 Then
                PolizaInfo.CveBusqueda1 = "1120"
                PolizaInfo.CveBusqueda2 = "1120"
                PolizaInfo.ReferenciaMovto = Funciones.StringLimit("REEXPEDICION CPTO X CXC :" & rowFactura("CFD_Serie") & rowFactura("CFD_Folio") & rowFactura("Name"), 150, Nothing)
                PolizaInfo.FechaPoliza = CDate(rowFactura("CancelacionFecha"))
            End If

            PolizaInfo.FechaMovto = Now()
            ' A Date parameter left at Nothing holds the default date. In that case the document
            ' date is the invoice date, and otherwise the original invoice's date from the reissue
            ' is used.
            PolizaInfo.FechaDocumento = CDate(If(FHAFacturaOriginalRefact = Nothing, rowFactura("CFD_Fecha"), FHAFacturaOriginalRefact))
            ' The FolioPoliza argument is not copied; the line always starts with folio 0.
            PolizaInfo.FolioPoliza = 0
            PolizaInfo.NumPoliza = CStr(rowFactura("CFD_Folio"))

            PolizaInfo.SerieReferencia = rowFactura("CFD_Serie").ToString.Trim
            PolizaInfo.IdCapturaContable = IdCapturaContable
            PolizaInfo.NumMovimiento = 1

            'LINEAS GRID CONCEPTOS HTM

            If Not String.IsNullOrWhiteSpace(ConceptoServicio) Then
                PolizaInfo.CopaConceptoServicio = ConceptoServicio
            Else
                PolizaInfo.CopaConceptoServicio = String.Empty
            End If


            '##########################  MULTI MONEDAS    #################################################

            'Se Buscó en el proc_BuscaXMLRFC
            Dim Importe As Double = CDbl(rowFactura("CFD_Total"))
            Dim Moneda As String = IIf(IsDBNull(rowFactura("CFD_Moneda")), String.Empty, rowFactura("CFD_Moneda"))
            ' A missing exchange rate is taken as 1, so non-MXN amounts pass through unchanged.
            Dim Paridad As Double = If(IsDBNull(rowFactura("CFD_TipoCambio")), 1, CDbl(rowFactura("CFD_TipoCambio")))

            ' In "ASIENTOS" mode, peso invoices are expressed in foreign units: a total of 1000 at
            ' rate 20 becomes 50.
            If ConfigGralCxCInfo.FacturasAPolizasDolaresAsientoComplementaria = "ASIENTOS" Then
                If Moneda = "MXN" Then
                    Importe /= Paridad
                End If
            Else
                ' Otherwise, foreign-currency totals are rounded to cents in the foreign unit and
                ' converted back. For example, 1000.07 at rate 20 gives 50.0035, which rounds to
                ' 50.00 and becomes 1000.00.
                If Moneda <> "MXN" Then
                    Importe = Math.Round(Importe / Paridad, 2)
                    Importe = Importe * Paridad
                End If
            End If

            PolizaInfo.Moneda = Moneda
            PolizaInfo.Paridad = CStr(Paridad)

            Dim rowFacturaDiferencia As Double = CDbl(IIf(IsDBNull(rowFactura("DiferenciaTipoCambio")), 0, rowFactura("DiferenciaTipoCambio")))

            ' A nonzero exchange difference replaces the converted amount with the raw total plus
            ' the difference, discarding the conversion above.
            If rowFacturaDiferencia <> 0 Then
                Importe = CDbl(rowFactura("CFD_Total") + rowFacturaDiferencia)
            End If

            ' Non-cancelled invoices post a debit (Cargo) and cancelled ones a credit (Credito),
            ' and the opposite side is zeroed. Type "D" always uses the raw CFD_Total rather than
            ' the converted amount.
            If String.Compare(StatusFactura, "CANCELADA", True) <> 0 Then
                PolizaInfoExt.Credito = 0
                Select Case TipoMovto.Trim.ToUpper
                    Case "C" 'Credito
                        PolizaInfo.Cargo = Importe

                    Case "D" 'Debito
                        PolizaInfo.Cargo = CDbl(rowFactura("CFD_Total"))
                End Select
            Else
                PolizaInfoExt.Cargo = 0
                Select Case TipoMovto.Trim.ToUpper
                    Case "C" 'Credito
                        PolizaInfo.Credito = Importe

                    Case "D" 'Debito
                        PolizaInfo.Credito = CDbl(rowFactura("CFD_Total"))
                End Select
            End If

            PolizaInfo.ReferPoliza = String.Empty
            PolizaInfo.RFCxml = rowFactura("RFCReceptor").ToString.Trim
            PolizaInfo.UUIDxml = rowFactura("UUID").ToString.Trim
            ' The amount reported for the XML is the converted or adjusted Importe, even for type
            ' "D" lines.
            PolizaInfo.MontoXML = Importe

            ' Month and year come from FechaPoliza after the cancellation override, so a cancelled
            ' invoice is filed in its cancellation period.
            PolizaInfo.MesProceso = PolizaInfo.FechaPoliza.Month
            PolizaInfo.AnioProceso = PolizaInfo.FechaPoliza.Year

            ' A failed lookup yields 0 rather than an exception.
            PolizaInfo.IdGuardata = GetIdGuardata(rowFactura("UUID").ToString.Trim)
            PolizaInfo.versPoliza = versPoliza

            ' Clearing this variable leaves the object intact, because PolizaInfoExt still
            ' references it and is returned.
            PolizaInfo = Nothing

        Catch ex As Exception
            Throw New Exception(String.Format("Ocurrió un error al cargar la poliza:" & vbCrLf & "{0}", ex.Message))
        End Try

        Return PolizaInfoExt

    End Function

    ''' <summary>
    ''' Looks up the external document id for a UUID. It first gets the project id, then that
    ''' project's connection string. It returns 0 when either is missing or any step throws.
    ''' </summary>
    Private Function GetIdGuardata(ByVal UUID As String) As Integer


        Try
            Dim idGuardata As Integer = 0
            Dim stringConexion As String = String.Empty
            Dim clsConta = New CLS_ContabilidadElectronicaSINFbal

            ' idGuardata is always 0 here, so the project id is always fetched.
            If idGuardata = 0 Then
                idGuardata = clsConta.GetIdGuardataProject()
            End If

            'Jalar el String de la BD's
            If stringConexion = String.Empty Then
                stringConexion = clsConta.GetStringConexionGuardata(idGuardata)
            End If

            ' The Integer is read as a Boolean, so any nonzero project id continues to the lookup.
            If idGuardata Then
                If stringConexion = String.Empty Then
                    Return 0
                End If

                Return clsConta.IdGudardata(UUID, stringConexion)

            Else
                Return 0
            End If

        Catch
            ' Every exception is swallowed and reported as id 0, which callers receive as a normal
            ' value.
            Return 0
        End Try

    End Function

End Class
End Namespace
