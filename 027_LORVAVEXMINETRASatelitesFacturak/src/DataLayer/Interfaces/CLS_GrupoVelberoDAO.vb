' Imports XML documents from the configured input directory and turns each file into a generic
' invoice or credit-note operation. Each .xml file is read into a DataSet whose tables are taken
' by position for the customer header, the address, the document header and the detail lines. The
' CTIPOP column of the document header chooses between the invoice and credit-note prefix and the
' matching comprobante type. The operation is then filled in, the file is moved into a dated
' per-prefix folder, and the operation is saved through the inherited Insert. A failure in one
' file is reported and the loop moves on to the next file, while missing configuration aborts the
' whole run with a wrapped exception.
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Constants
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA
Imports System.IO
Imports System.Data.SqlClient
Imports CFDLib.v3_3_0_23
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer

Namespace DataLayer.Interfaces
    Partial Public Class CLS_GrupoVelberoDAO
        Inherits CLS_GenericSQLInterfaseDAO
        ' Constants this class reads whose declarations the first commit lacks (each named for what it holds).
        Private Const FORMA_DE_PAGO_DEFAULT As String = "FORMA_DE_PAGO_DEFAULT"
        ''' <summary>
        ''' FORMA_DE_PAGO_DEFAULT is written as the payment form on every document. INVOICEPREFIX
        ''' and NOTACREDITOPREFIX serve as the folio series and also name the subfolder that
        ''' receives each processed file.
        ''' </summary>
        Private Const INVOICEPREFIX As String = "INVOICEPREFIX"
        Private Const LCH_01 As String = "LCH_01"
        Private Const LCH_04 As String = "LCH_04"
        Private Const NOTACREDITOPREFIX As String = "NOTACREDITOPREFIX"
        Private Const SHORT_DATE_FOLDER_FORMAT_YYYY_MM_DD As String = "SHORT_DATE_FOLDER_FORMAT_YYYY_MM_DD"
        ''' <summary>
        ''' Needs gSystemConfig to be loaded with a non-empty InputDirectory; otherwise LCH_01 or
        ''' LCH_04 is thrown and then rewrapped by the outer catch.
        ''' </summary>
        Public Sub ImportDocuments()
            Try
                If (gSystemConfig IsNot Nothing) Then
                    If Not String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then
                        Dim inFolder As String = String.Empty
                        ' GetFiles lists only the top level of the directory, so files already
                        ' moved into the dated subfolders are not picked up again on a later run.
                        Dim files As String() = Directory.GetFiles(gSystemConfig.InputDirectory)
                        Dim hdtb As DataTable = Nothing
                        Dim dtb As DataTable = Nothing
                        Dim dsData As DataSet = Nothing
                        Dim fiFile As FileInfo = Nothing
                        Dim Filename As String
                        If Not files Is Nothing Then
                            If files.Length > 0 Then
                                For Each Filename In files
                                    fiFile = New FileInfo(Filename)
                                    Try
                                        ' The extension match ignores case, so ".XML" is accepted
                                        ' as well. Files with any other extension are left where
                                        ' they are.
                                        If (String.Compare(fiFile.Extension, ".xml", True) = 0) Then
                                            dsData = New DataSet

                                            ' ReadXml infers the table layout from the file's own
                                            ' structure, so the position of each table depends on
                                            ' the order of elements in the XML.
                                            dsData.ReadXml(Filename)

                                            If (Not dsData Is Nothing) Then
                                                If (dsData.Tables.Count > 0) Then
                                                    ' 1 Información del Cliente (Documento original Grupo Galrolix)
                                                    ' 4 Información del concepto (Documento original Grupo Galrolix)
                                                    Dim _BTConceptos As DataTable = dsData.Tables(0)
                                                    ' Tables are taken by index up to 5, so the file
                                                    ' must yield at least six tables. If a table is
                                                    ' missing, the index throws and the per-file catch
                                                    ' handles it.
                                                    hdtb = dsData.Tables(1)
                                                    Dim _BTCustomer As DataTable = dsData.Tables(2)
                                                    dtb = dsData.Tables(3)
                                                    Dim dtConceptos As DataTable = dsData.Tables(4)
                                                    Dim dtTotales As DataTable = dsData.Tables(5)

                                                    ' Only row 0 of the document table is read. Its
                                                    ' CVENOT value becomes the control and order number
                                                    ' and serves as the key for finding an existing
                                                    ' operation.
                                                    Dim progresivefol As String = dtb.Rows(0)("CVENOT").ToString().Trim()
                                                    Dim addendaFolio As String = String.Empty
                                                    If (dtb.Rows(0)("CTIPOP").ToString().Trim() = "") Then
                                                        addendaFolio = INVOICEPREFIX
                                                    Else
                                                        addendaFolio = NOTACREDITOPREFIX

                                                    End If

                                                    ' Looking up by folio and prefix lets a re-imported
                                                    ' document update its existing operation object.
                                                    ' When the lookup finds nothing, a new one is
                                                    ' created.
                                                    Dim info As CLS_InterfaseGenericOperationInfo = GetGenericSQLOperation(progresivefol, addendaFolio)

                                                    If (info Is Nothing) Then
                                                        info = New CLS_InterfaseGenericOperationInfo()
                                                    End If
                                                    With info
                                                        ' Both dates are set to the moment of import, not to
                                                        ' any date taken from the file.
                                                        .FechaFactura = Now
                                                        .InvoiceDate = Now
                                                        .FolioSerie = addendaFolio
                                                        .NumeroControl = progresivefol
                                                        .NumeroOrden = .NumeroControl
                                                        .CondicionesPago = dtb.Rows(0)("NDIAPAG").ToString().Trim()
                                                        ' En lugar de tomar el valor del impuesto se le asigna un texto fijo
                                                        .FormaPago = FORMA_DE_PAGO_DEFAULT

                                                        .MetodoPago = dtb.Rows(0)("cmetpag").ToString().Trim()
                                                        .Moneda = dtb.Rows(0)("CMONEDA").ToString().Trim()
                                                        .Observaciones1 = dtb.Rows(0)("NOMBREPAC").ToString().Trim()
                                                        .Observaciones2 = dtb.Rows(0)("CCENTRO").ToString().Trim()
                                                        ' Val parses only the leading number and returns 0
                                                        ' for a blank or non-numeric value; for example,
                                                        ' "17.5 MXN" gives 17.5. Double.Parse then converts
                                                        ' that Double back through its string form.
                                                        .Paridad = Double.Parse(Val(dtb.Rows(0)("NPARIDAD").ToString().Trim()))
                                                        .Subtotal = Double.Parse(Val(dtb.Rows(0)("subtotal").ToString().Trim()))
                                                        '########################################################################################
                                                        'Se modifica la forma en la cual se obtienen los impuestos de la información obtenida por parte del
                                                        'Subsistema de Facturación y Cobro de Grupo Galrolix
                                                        '########################################################################################
                                                        .TasaIva = 0D
                                                        ' The header VAT rate and total are forced to zero.
                                                        ' The per-line tax values are carried instead in
                                                        ' ExtraNumerico1 and ExtraNumerico2 of each detail
                                                        ' item.
                                                        .TotalIva = 0D
                                                        .TotalImporte = Double.Parse(Val(dtb.Rows(0)("Total").ToString().Trim()))
                                                        Dim TipoCom As CLS_TipoComprobanteBAL
                                                        TipoCom = New CLS_TipoComprobanteBAL
                                                        If (dtb.Rows(0)("CTIPOP").ToString().Trim() = "") Then

                                                            ' The type is looked up by the key "I" or "C", and
                                                            ' its Descripcion is overwritten with that same key.
                                                            .TipoComprobante = TipoCom.GetTipoComprobanteByClave("I")
                                                            .TipoComprobante.Descripcion = "I"
                                                        Else
                                                            .TipoComprobante = TipoCom.GetTipoComprobanteByClave("C")
                                                            .TipoComprobante.Descripcion = "C"


                                                        End If

                                                        Dim sucursalBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SucursalBAL
                                                        ' Branch 1 is always used, and ExpedidoEn points to
                                                        ' the same object as Sucursal.
                                                        .Sucursal = sucursalBAL.GetSucursal(1)
                                                        .ExpedidoEn = .Sucursal

                                                        Dim serieControl As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SerieBAL
                                                        ' The series is looked up by the prefix chosen from
                                                        ' CTIPOP.
                                                        .Serie = serieControl.GetSeriesBySerie(.FolioSerie)


                                                        ' 1 Información del Cliente (Documento original Grupo Galrolix)
                                                        .Receptor.ClaveCliente = dtb.Rows(0)("CCLIENTE").ToString().Trim()
                                                        ' NOMBRE from the header table fills both the legal
                                                        ' name and the commercial name.
                                                        .Receptor.Rfc = hdtb.Rows(0)("RFC").ToString().Trim()
                                                        .Receptor.RazonSocial = hdtb.Rows(0)("NOMBRE").ToString().Trim()
                                                        .Receptor.NombreComercial = hdtb.Rows(0)("NOMBRE").ToString().Trim()
                                                        ' Blank street, number, neighbourhood, locality and
                                                        ' postal-code fields receive the text "NO SE
                                                        ' ENCONTRÓ". Municipio, Estado and Pais are copied
                                                        ' as they are, even when empty.
                                                        .Receptor.DomicilioFical.Calle = IIf(_BTCustomer.Rows(0)("cdircalle").ToString().Trim() = String.Empty, "NO SE ENCONTRÓ", _BTCustomer.Rows(0)("cdircalle").ToString().Trim())
                                                        .Receptor.DomicilioFical.noExterior = IIf(_BTCustomer.Rows(0)("cdirexte").ToString().Trim() = String.Empty, "NO SE ENCONTRÓ", _BTCustomer.Rows(0)("cdirexte").ToString().Trim())
                                                        .Receptor.DomicilioFical.noInterior = IIf(_BTCustomer.Rows(0)("cdirinte").ToString().Trim() = String.Empty, "NO SE ENCONTRÓ", _BTCustomer.Rows(0)("cdirinte").ToString().Trim())
                                                        .Receptor.DomicilioFical.Colonia = IIf(_BTCustomer.Rows(0)("cdircolo").ToString().Trim() = String.Empty, "NO SE ENCONTRÓ", _BTCustomer.Rows(0)("cdircolo").ToString().Trim())
                                                        .Receptor.DomicilioFical.Localidad = IIf(_BTCustomer.Rows(0)("cdirlocal").ToString().Trim() = String.Empty, "NO SE ENCONTRÓ", _BTCustomer.Rows(0)("cdirlocal").ToString().Trim())
                                                        .Receptor.DomicilioFical.CodigoPostal = IIf(_BTCustomer.Rows(0)("CCODPOST").ToString().Trim() = String.Empty, "NO SE ENCONTRÓ", _BTCustomer.Rows(0)("CCODPOST").ToString().Trim())
                                                        .Receptor.DomicilioFical.Municipio = _BTCustomer.Rows(0)("cmunidesc").ToString().Trim()
                                                        .Receptor.DomicilioFical.Estado = _BTCustomer.Rows(0)("CESTADO").ToString().Trim()
                                                        .Receptor.DomicilioFical.Pais = _BTCustomer.Rows(0)("cpaisdesc").ToString().Trim()
                                                        .Receptor.Email = hdtb.Rows(0)("CORREOE").ToString().Trim()
                                                        Dim impt As New CLS_ImpuestoInfo()
                                                        impt.Importe = 0D
                                                        impt.Tasa = 0D
                                                        ' Adds a single tax entry with zero amount and zero
                                                        ' rate, to match the zeroed header totals.
                                                        .Impuestos.Add(impt)

                                                        .FacturakFileNameTXT = fiFile.Name
                                                        ' Detalle
                                                        .Detalle.Clear()
                                                        ' Detalle is cleared just before this, so a reused
                                                        ' operation keeps only the lines taken from the
                                                        ' current file.
                                                        Dim intDetCounter As Integer = 0

                                                        Dim ddEtl As CLS_OperacionDetalleInfo
                                                        ' Creates one detail item per row of table 4, in row
                                                        ' order. Values are assigned as trimmed strings and
                                                        ' converted implicitly to each property's type.
                                                        For intDetCounter = 0 To dtConceptos.Rows.Count - 1
                                                            ddEtl = New CLS_OperacionDetalleInfo()
                                                            ddEtl.Cantidad = dtConceptos.Rows(intDetCounter)("NUNIDADE").ToString().Trim()
                                                            ddEtl.Unidades = dtConceptos.Rows(intDetCounter)("Cvemedida").ToString().Trim()
                                                            ddEtl.Codigo = dtConceptos.Rows(intDetCounter)("Productoid").ToString().Trim()
                                                            ddEtl.Descripcion = dtConceptos.Rows(intDetCounter)("DescProductoid").ToString().Trim()
                                                            ddEtl.ValorUnitario = dtConceptos.Rows(intDetCounter)("Valor_Unitario").ToString().Trim()
                                                            ddEtl.Importe = dtConceptos.Rows(intDetCounter)("Total").ToString().Trim()
                                                            '########################################################################################
                                                            'Se carga la información obtenida de la columna llamada TasaImpuesto
                                                            '########################################################################################
                                                            ddEtl.ExtraNumerico1 = dtConceptos.Rows(intDetCounter)("Impuesto").ToString().Trim()
                                                            ' Impuesto goes to ExtraNumerico1 and TasaImpuesto
                                                            ' goes to ExtraNumerico2.
                                                            ddEtl.ExtraNumerico2 = dtConceptos.Rows(intDetCounter)("TasaImpuesto").ToString().Trim()
                                                            .Detalle.Add(ddEtl)
                                                        Next

                                                        ' Mover archivo procesado
                                                        inFolder = String.Format("{0}{1}", mod_path_(gSystemConfig.InputDirectory), Format(Now, SHORT_DATE_FOLDER_FORMAT_YYYY_MM_DD))
                                                        ' The archive folder nests the prefix under a
                                                        ' date-named folder inside the input directory, so
                                                        ' files are grouped by import day and then by
                                                        ' document kind.
                                                        inFolder = String.Format("{0}{1}", mod_path_(inFolder), String.Format("{0}", addendaFolio))
                                                        If (Not Directory.Exists(inFolder)) Then
                                                            Directory.CreateDirectory(inFolder)
                                                        End If
                                                        Dim destination As String = Path.Combine(inFolder, fiFile.Name)
                                                        ' Any earlier file with the same name is deleted
                                                        ' first, because File.Move fails when the
                                                        ' destination already exists.
                                                        If (File.Exists(destination)) Then
                                                            File.Delete(destination)
                                                        End If
                                                        ' The file is moved before Insert runs. If Insert
                                                        ' fails, the catch runs with the file already in the
                                                        ' dated folder.
                                                        File.Move(Filename, String.Format("{0}{1}", mod_path_(inFolder), fiFile.Name))
                                                        ' Saves the filled operation through the inherited
                                                        ' Insert; reaching this call ends the work for this
                                                        ' file.
                                                        Insert(info)
                                                    End With
                                                End If
                                            End If
                                        End If
                                    Catch Ex As Exception
                                        ' The failure stays within this file. The helper is called
                                        ' to move the file, using inFolder, which is empty if the
                                        ' error came before the folder path was built. An error
                                        ' email is sent, the message is recorded through
                                        ' SetNewMensaje, and the loop continues with the next
                                        ' file.
                                        Dim currentMessage As String = "Error: " & fiFile.Name & " - " & Ex.Message
                                        Ex = New CoreException(Ex.Message, currentMessage)
                                        CoreException.CoreException_MoverArchivosImportacion_AError(fiFile.Name, inFolder)
                                        CoreException.CoreException_EnviarCorreoError("Error: " & fiFile.Name, String.Empty)
                                        SetNewMensaje(currentMessage)
                                    End Try
                                Next
                            End If
                        End If
                    Else
                        ' Both configuration errors are raised inside the outer Try, so callers
                        ' see them only in the wrapped form built below.
                        Throw New Exception(LCH_04)
                    End If
                Else
                    Throw New Exception(LCH_01)
                End If
            Catch ex As Exception
                ' Errors reaching this level are prefixed with a Spanish message, written to the
                ' console and thrown as a new exception.
                Dim msg As String = String.Format("No ha sido posible executar la operacion : {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Sub
    End Class


End Namespace
