using System;
using System.Data;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion
{
    /// <summary>
    /// The SAT loader's in-memory books, written from CLS_LoaderDataSet's pieces: each table holds the columns that
    /// its loaders fill and select on (the books' key and audit columns and the payment date typed as 007's payment
    /// tables type them, the others text, as the bulk copy converts them into the book's columns).
    /// </summary>
    public partial class CLS_SchemaTables
    {
        /// <summary>The CFDI books that one import fills: master, header, lines, taxes, relations, complements.</summary>
        public static DataSet StructureGenericDataset()
        {
            DataSet ds = new DataSet("StructureGenericDataset");
            ds.Tables.AddRange(new DataTable[]
            {
                Table("gMaestra", "CVE_BLOQ NUM_DOC FHA_ALTA FHA_CAMBIO USUARIO ULTIMOUSR ACTUALIZADO NUMDOCPADRE BLQPADRE CONT_ENC Serie Version TipoComprobante Folio Xml FechaTimbrado FechaFacturacion RFCEmisor RFCReceptor Subtotal Total Descuento UUID Iva RazonSocialEmisor RazonSocialReceptor Anio Mes Moneda TipoCambio FormaDePago MetodoDePago LugarExpedicion Origen AgrupacionId IsValid Estatus Cancelado ISHPorcentaje ISHImporte FechaPago MontoPago CVE_ENC"),
                Table("gComprobanteENC", "CVE_BLOQ NUM_DOC FHA_ALTA FHA_CAMBIO USUARIO ULTIMOUSR ACTUALIZADO NUMDOCPADRE BLQPADRE CONT_ENC CondicionesDePago Descuento EmisorCalle EmisorCodigoPostal EmisorColonia EmisorEstado EmisorMunicipio EmisorNoExterior EmisorPais EmisorRazonSocial EmisorRFC FormaDePago NoCertificado ReceptorCalle ReceptorCodigoPostal ReceptorColonia ReceptorEstado ReceptorMunicipio ReceptorNoExterior ReceptorPais ReceptorRazonSocial ReceptorRFC Serie Folio Confirmacion TipoRelacion CfdiRelacionadoUUID ReceptorResidenciafiscal ReceptorNumRegIdTrib ReceptorUsoCFDI FechaTimbrado UUID IdgMaestra Iva Subtotal Total Periodicidad Meses Anio EmisorFacAtrAdquirente Exportacion DomicilioFiscalReceptor RegimenFiscalReceptor SelloCFD Sello CVE_ENC"),
                Table("gComprobanteDET", "CVE_BLOQ NUM_DOC FHA_ALTA FHA_CAMBIO ACTUALIZADO USUARIO CONT_ENC Descripcion noIdentificacion unidad ClaveProducto ClaveProdServ ClaveUnidad TrasladoImpuesto TrasladoTipoFactor RetencionImpuesto RetencionTipoFactor Cantidad Importe valorUnitario DescuentoConcepto TrasladoBase TrasladoTasaoCuota TrasladoImporte IvaTraslado IEPSTraslado RetencionBase RetencionTasaoCuota RetencionImporte ObjetoImp ClaveGuidDet idDet"),
                Table("ImpuestosTraslados", "CVE_ENC CVE_BLOQ NUM_DOC FHA_ALTA FHA_CAMBIO USUARIO ULTIMOUSR ACTUALIZADO NUMDOCPADRE BLQPADRE CONT_ENC impuesto tipoFactor IdComprobante tasa importe Base"),
                Table("ImpuestosRetenciones", "CVE_ENC CVE_BLOQ NUM_DOC FHA_ALTA FHA_CAMBIO USUARIO ULTIMOUSR ACTUALIZADO NUMDOCPADRE BLQPADRE CONT_ENC impuesto IdComprobante importe"),
                Table("TipoRelacionCFDI", "IdOperacion CVE_ENC CVE_BLOQ NUM_DOC FHA_ALTA FHA_CAMBIO USUARIO ULTIMOUSR ACTUALIZADO NUMDOCPADRE BLQPADRE CONT_ENC Tipo UUIDMaestra"),
                Table("UUIDRelacionadoCFDI", "IdOperacion CVE_ENC CVE_BLOQ NUM_DOC FHA_ALTA FHA_CAMBIO USUARIO ULTIMOUSR ACTUALIZADO NUMDOCPADRE BLQPADRE CONT_ENC IdTipo TipoRelacion UUIDMaestra UUIDRelacionado"),
                Table("ImpuestoProducto", "ClaveGuidDet CVE_ENC CVE_BLOQ NUM_DOC FHA_ALTA FHA_CAMBIO USUARIO ULTIMOUSR ACTUALIZADO NUMDOCPADRE BLQPADRE CONT_ENC IdDetalle Tipo Impuesto TipoFactor Base Importe TasaOCuota"),
                Table("AddendaNumOrden", "UUID CVE_ENC CVE_BLOQ NUM_DOC FHA_ALTA FHA_CAMBIO USUARIO ULTIMOUSR ACTUALIZADO NUMDOCPADRE BLQPADRE CONT_ENC numOrden"),
                Table("ValesDeDespensaENC", "UUID CVE_BLOQ NUM_DOC FHA_ALTA FHA_CAMBIO USUARIO ULTIMOUSR ACTUALIZADO NUMDOCPADRE BLQPADRE CONT_ENC version tipoOperacion registroPatronal numeroDeCuenta total"),
                Table("ValesDeDespensaDET", "NUM_DOC CVE_BLOQ CVE_ENC FHA_ALTA FHA_CAMBIO ACTUALIZADO USUARIO CONT_ENC identificador fecha rfc curp nombre numSeguridadSocial importe"),
                Table("ComercioExterior", "OperacionId CVE_BLOQ NUM_DOC FHA_ALTA FHA_CAMBIO USUARIO ULTIMOUSR ACTUALIZADO NUMDOCPADRE BLQPADRE CONT_ENC CertificadoOrigen ClaveDePedimento Incoterm MotivoTraslado NumCertificadoOrigen NumeroExportadorConfiable Subdivision TipoCambioUSD TipoOperacion TotalUSD Version Observaciones EmisorCurp EmisorCalle EmisorNumeroExterior EmisorNumeroInterior EmisorColonia EmisorLocalidad EmisorReferencia EmisorMunicipio EmisorEstado EmisorPais EmisorCodigoPostal PropietarioNumRegIdTrib PropietarioResidenciaFiscal ReceptorCurp ReceptorNumRegIdTrib ReceptorCalle ReceptorNumeroExterior ReceptorNumeroInterior ReceptorColonia ReceptorLocalidad ReceptorReferencia ReceptorMunicipio ReceptorEstado ReceptorPais ReceptorCodigoPostal DestinatarioCurp DestinatarioNumRegIdTrib DestinatarioRfc DestinatarioNombre DestinatarioCalle DestinatarioNumeroExterior DestinatarioNumeroInterior DestinatarioColonia DestinatarioLocalidad DestinatarioReferencia DestinatarioMunicipio DestinatarioEstado DestinatarioPais DestinatarioCodigoPostal"),
                Table("ComercioExteriorMercancia", "OperacionId CVE_BLOQ NUM_DOC FHA_ALTA FHA_CAMBIO USUARIO ULTIMOUSR ACTUALIZADO NUMDOCPADRE BLQPADRE CONT_ENC NoIdentificacion FraccionArancelaria CantidadAduana UnidadAduana ValorUnitarioAduana ValorDolares"),
                Table("MercanciaDescripcionEspecifica", "OperacionId CVE_BLOQ NUM_DOC FHA_ALTA FHA_CAMBIO USUARIO ULTIMOUSR ACTUALIZADO NUMDOCPADRE BLQPADRE CONT_ENC Marca Modelo SubModelo NumeroSerie"),
                Table("EstadoDeCuentaCombustible", "UUID CVE_ENC CVE_BLOQ NUM_DOC FHA_ALTA FHA_CAMBIO USUARIO ULTIMOUSR ACTUALIZADO NUMDOCPADRE BLQPADRE CONT_ENC TipoOperacion NumeroDeCuenta SubTotal Total"),
                Table("ComplementosPagosTotales", "OperacionId CVE_ENC CVE_BLOQ NUM_DOC FHA_ALTA FHA_CAMBIO USUARIO ULTIMOUSR ACTUALIZADO NUMDOCPADRE BLQPADRE CONT_ENC TotalRetencionesIVA TotalRetencionesISR TotalRetencionesIEPS TotalTrasladosBaseIVA16 TotalTrasladosImpuestoIVA16 TotalTrasladosBaseIVA8 TotalTrasladosImpuestoIVA8 TotalTrasladosBaseIVA0 TotalTrasladosImpuestoIVA0 TotalTrasladosBaseIVAExento MontoTotalPagos"),
                ComplementosPagosPago(),
                ComplementosPagosDoctoRelacionado(),
                ComplementosPagosImpuestos(),
                ComplementosPagosRetencion(),
                ComplementosPagosTraslado(),
                gRecibos(),
                Table("ACuentaTerceros", "gMaestraID CVE_ENC CVE_BLOQ NUM_DOC FHA_ALTA FHA_CAMBIO USUARIO ULTIMOUSR ACTUALIZADO NUMDOCPADRE BLQPADRE CONT_ENC NombreACuentaTerceros RfcACuentaTerceros RegimenFiscalACuentaTerceros DomicilioFiscalACuentaTerceros"),
                Table("ImpuestosLocales", "CVE_ENC CVE_BLOQ NUM_DOC FHA_ALTA FHA_CAMBIO USUARIO ULTIMOUSR ACTUALIZADO NUMDOCPADRE BLQPADRE CONT_ENC IdgMaestra Version TotaldeRetenciones TotaldeTraslados"),
                Table("ImpuestosTrasladosLocales", "CVE_ENC CVE_BLOQ NUM_DOC FHA_ALTA FHA_CAMBIO USUARIO ULTIMOUSR ACTUALIZADO NUMDOCPADRE BLQPADRE CONT_ENC IdgMaestra IdImpuestoLocal TextAlias ImpLocTrasladado TasadeTraslado Importe"),
                Table("ImpuestosRetencionesLocales", "CVE_ENC CVE_BLOQ NUM_DOC FHA_ALTA FHA_CAMBIO USUARIO ULTIMOUSR ACTUALIZADO NUMDOCPADRE BLQPADRE CONT_ENC IdgMaestra IdImpuestoLocal TextAlias ImpLocRetenido TasadeRetencion Importe"),
                Table("FailImportXml", "CVE_ENC CVE_BLOQ FHA_ALTA FHA_CAMBIO USUARIO ULTIMOUSR ACTUALIZADO NUMDOCPADRE BLQPADRE CONT_ENC NUM_DOC UUID Path Content ErrorMessage"),
                gBitacora(),
                Table("ResumeImport", "UUID IdMaestra Resultado FileName")
            });
            return ds;
        }

        /// <summary>The catalogue books (clients, suppliers, employees, products) that an import adds to.</summary>
        public static DataSet StructureAditionalsDataset()
        {
            DataSet ds = new DataSet("StructureAditionalsDataset");
            ds.Tables.AddRange(new DataTable[]
            {
                Table("eClient", "RFC RazonSocial NombreComercial Calle CodigoPostal Colonia Estado Localidad Municipio NoExterior NoInterior Pais Referencia UsoCFDI NumRegIdTrib ResidenciaFiscal RegimenFiscalReceptor"),
                Table("eSupplier", "RFC RazonSocial NombreComercial Calle CodigoPostal Colonia Estado Localidad Municipio NoExterior NoInterior Pais Referencia RegimenFiscalReceptor"),
                Table("eEmployee", "RFC Nombre NumEmpleado Curp Departamento Puesto Antiguedad NumSeguridadSocial RiesgoPuesto TipoRegimen TipoJornada TipoContrato Sindicalizado FechaInicioRelLaboral PeriodicidadPago SalarioBaseCotApor SalarioDiarioIntegrado CuentaBancaria Banco ClaveEntFed RFCEmpresa RazonSocial MetodoDePago EstatusMigracionZalbeno"),
                Table("eProduct", "Clave Descripcion Medida ValorUnitario"),
                Table("eProductSupplier", "Clave Descripcion Medida ValorUnitario RFCProveedor RazonSocialProveedor"),
                Table("eProductTrabajador", "Clave Descripcion Medida CodigoProducto ValorUnitario"),
                Table("AditionalBooksMaster", "Book TableTemp FieldsKey Fields Overwrite TipoMovimiento TipoPercepcion_Deduccion Concepto Clave ImporteExento ImporteGravado Procesado DiasHorasExtra HorasExtra ImportePagadoHorasExtra TipoHorasExtra DescuentoIncapacidad DiasIncapacidad TipoIncapacidad")
            });
            // the import finds a catalogue's row by its book (Rows.Find) and writes there the fields it bulk-inserts
            DataTable master = ds.Tables["AditionalBooksMaster"];
            master.PrimaryKey = new[] { master.Columns["Book"] };
            return ds;
        }

        /// <summary>The documents already in the master that an overwriting import replaces (the #UUIDExistentes table).</summary>
        public static DataTable UUIDExistentes()
        {
            return Table("UUIDExistentes", "NUM_DOC UUID");
        }

        /// <summary>One payroll receipt's movements (perceptions, deductions, extra hours, disabilities, other payments).</summary>
        public static DataTable gRecibos()
        {
            return Table("gRecibos", "ComprobanteId NUM_DOC FHA_ALTA USUARIO NUMDOCPADRE BLQPADRE CONT_ENC ClaveNomina TipoNomina EmisorCurp Sindicalizado ClaveEntFed SubRFCLabora TipoOtroPago OtroPagoClave Version Series_Folios ConceptoPago FormaPago CondicionesDePago MetodoPago ErrorMessage NoInterior IdOperation Folio TipoRegimen TipoPercepcion_Deduccion TipoMovimiento TipoJornada TipoHorasExtra TipoContrato Sucursal Serie RiesgoPuesto RFC RegistroPatronal RfcPatronOrigen Referencia RazonSocial Puesto PeriodicidadPago Pais NumSeguridadSocial NumEmpleado NoExterior NoControl Municipio Moneda Localidad Estado Email Departamento CURP Concepto Colonia CodigoPostal Clave CLABE Calle Banco CuentaBancaria Antiguedad OrigenRecurso OtroPagoConcepto FechaPago FechaInicioRelLaboral FechaInicialPago FechaFinalPago IsInGuardata IsCanceled IdBitacora Procesado Total TipoIncapacidad TipodeCambio Subtotal SalarioDiarioIntegrado SalarioBaseCotApor NumDiasPagados IVAImporte ImportePagadoHorasExtra ImporteGravado ImporteExento HorasExtra DiasIncapacidad DiasHorasExtra DescuentoIncapacidad MontoRecursoPropio SubPorcentajeTiempo AccionValorMercado AccionPrecioAlOtorgarse JubTotalPagado JubTotalParcialidad JubMontoDiario JubIngresoAcumulable JubIngresoNoAcumulable SepTotalPagado SepNumAniosServicio SepUltimoSueldoMensOrd SepIngresoAcumulable SepIngresoNoAcumulable OtroPagoImporte OtroPagoSubsidioCausado CompensacionSaldoAFavor CompensacionAnio CompensacionRemanenteSalFav DeduccionImporte ImporteMonetario");
        }

        /// <summary>A table with the given columns: the books' keys and audit columns typed, the rest text.</summary>
        private static DataTable Table(string name, string columns)
        {
            DataTable dt = new DataTable(name);
            foreach (string column in columns.Split(' '))
            {
                Type type;
                switch (column)
                {
                    case "CVE_ENC": case "CVE_BLOQ": case "NUM_DOC": case "NUMDOCPADRE": case "BLQPADRE":
                    case "IdgMaestra": case "IdComprobante": case "IdDetalle": case "IdOperacion": case "IdTipo":
                    case "gMaestraID": case "IdImpuestoLocal": case "IdMaestra": case "ComprobanteId":
                        type = typeof(decimal); break;
                    case "CONT_ENC":
                        type = typeof(int); break;
                    case "OperacionId":
                        type = typeof(double); break;
                    case "FHA_ALTA": case "FHA_CAMBIO": case "FechaPago":
                        type = typeof(DateTime); break;
                    case "ACTUALIZADO": case "IsValid":
                        type = typeof(bool); break;
                    default:
                        type = typeof(string); break;
                }
                dt.Columns.Add(new DataColumn(column, type));
            }
            return dt;
        }
    }
}
