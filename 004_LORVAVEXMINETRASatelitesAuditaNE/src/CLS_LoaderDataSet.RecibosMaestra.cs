/*
 * Copies payroll receipt data from a CFDI XML file into the shared `data` DataSet, keyed to the
 * last row of its gMaestra table. Load_gRecibos_32_33_40 reads the file into a separate DataSet to
 * find the Nomina Version attribute, gets a list of tables from a version-specific helper, and
 * appends one gRecibos row per source row, copying each "…SAT" column into the matching column
 * without the suffix. The four FillgMaestra methods deserialize the file as a Cfd32 or Cfd33
 * Comprobante plus a nomina entity and write TipoNomina, ClaveNomina, PeriodicidadPago and
 * FechaPago onto the last gMaestra row; the two Nomina12 variants also set Total, Subtotal and
 * Descuento. Every method indexes gMaestra at Count - 1, so the master row for the file, with its
 * UUID, must be added before any of them is called.
 */
using LORVAVEX.EVRERA;
using System;
using System.Collections.Generic;
using System.Data;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion
{
    public partial class CLS_LoaderDataSet
    {
        /// <summary>
        /// Builds gRecibos rows for one XML file from the tables returned by the Nomina 1.2 or 1.1
        /// helper. Nothing is added when the XML has no Nomina table, no rows in it, or no Version
        /// column. Rows are appended, not replaced, so calling it twice for the same file
        /// duplicates the receipts.
        /// </summary>
        private void Load_gRecibos_32_33_40(string XMLFile, CFDlibSerializer.Entities.Cfd32.Comprobante comprobante)
        {
            // Holds the version chosen below; stays empty when no Nomina table with a Version
            // column is found.
            string VersionNomina = "";
            DataSet NominaDataSet = new DataSet();
            // ReadXml infers a schema from the file, creating one table per repeating or
            // attributed element name, which is why the Nomina element is looked up below as a
            // table. A missing file or malformed XML throws here before any row is written.
            NominaDataSet.ReadXml(XMLFile);
            // Used as Count - 1 to reach the last gMaestra row; an empty gMaestra makes that index
            // -1 and the indexer throws.
            int maxGmaestraRows = data.Tables["gMaestra"].Rows.Count;
            // Starts empty so the Count check below is reached safely even when no helper is
            // called.
            List<DataTable> lstTablesNomina = new List<DataTable>();
            if (NominaDataSet != null && NominaDataSet.Tables.Contains("Nomina") && NominaDataSet.Tables["Nomina"].Rows.Count > 0)
            {
                // Only the first Nomina row is inspected, so a file with several Nomina elements
                // is classified by the first one.
                if (NominaDataSet.Tables["Nomina"].Columns.Contains("Version"))
                {
                    // An exact string comparison: any Version text other than "1.2", including
                    // surrounding spaces, goes to the other branch.
                    if (NominaDataSet.Tables["Nomina"].Rows[0]["Version"].ToString() == "1.2")
                    {
                        VersionNomina = "1.2";
                        // Passes the last gMaestra row's UUID to the 1.2 helper, which also
                        // receives the file path.
                        lstTablesNomina = GetNomina12BookDataSet_List(XMLFile, comprobante, data.Tables["gMaestra"].Rows[maxGmaestraRows - 1]["UUID"].ToString());
                    }
                    else
                    {
                        VersionNomina = "1.1";
                        // The 1.1 helper receives only the deserialized comprobante and the UUID,
                        // not the file path.
                        lstTablesNomina = GetNominaBookDataSet_List(comprobante, data.Tables["gMaestra"].Rows[maxGmaestraRows - 1]["UUID"].ToString());
                    }
                }
            }
            if (lstTablesNomina.Count > 0)
            {
                // Counts the tables already processed; it drives the suffix added to ClaveNomina
                // for every table after the first.
                int TableCount = 0;
                foreach (var NominadtBook in lstTablesNomina)
                {
                    var CurrentVersion = VersionNomina;
                    // The key is read once from the first row of each table and then written to
                    // every receipt built from that table, so all rows of one table share it. It
                    // falls back to an empty string when the value is DBNull; a table with no rows
                    // throws on Rows[0].
                    string ClaveNomina = NominadtBook.Rows[0]["ClaveNominaSAT"] != DBNull.Value ? NominadtBook.Rows[0]["ClaveNominaSAT"].ToString() : string.Empty;
                    // For the second and later tables, the hyphen-less UUID inside the key gets
                    // the table index appended to keep keys distinct. Example: UUID "AB-CD" gives
                    // "ABCD"; in the table at index 1 a key containing "ABCD" becomes one
                    // containing "ABCD1". If the key does not contain the hyphen-less UUID,
                    // Replace leaves it unchanged.
                    if (TableCount > 0)
                        ClaveNomina = ClaveNomina.Replace(data.Tables["gMaestra"].Rows[maxGmaestraRows - 1]["UUID"].ToString().Replace("-", ""), string.Format("{0}{1}", data.Tables["gMaestra"].Rows[maxGmaestraRows - 1]["UUID"].ToString().Replace("-", ""), TableCount.ToString()));
                    // Incremented after the check, so the first table keeps its key, the second
                    // gets suffix 1 and the third suffix 2.
                    TableCount++;

                    string FechaPagoSAT = NominadtBook.Rows[0]["FechaPagoSAT"] != DBNull.Value ? Convert.ToDateTime(NominadtBook.Rows[0]["FechaPagoSAT"]).ToString("yyyy-MM-dd H:mm:ss") : string.Empty;
                    string PeriodicidadPagoSAT = NominadtBook.Rows[0]["PeriodicidadPagoSAT"] != DBNull.Value ? NominadtBook.Rows[0]["PeriodicidadPagoSAT"].ToString() : string.Empty;

                    double TotalSAT = NominadtBook.Rows[0]["TotalSAT"] != DBNull.Value ? Convert.ToDouble(NominadtBook.Rows[0]["TotalSAT"].ToString()) : 0;
                    double SubtotalSAT = NominadtBook.Rows[0]["SubtotalSAT"] != DBNull.Value ? Convert.ToDouble(NominadtBook.Rows[0]["SubtotalSAT"].ToString()) : 0;
                    double Descuento = SubtotalSAT - TotalSAT;


                    // Each row of the current table becomes one gRecibos row, so a table with
                    // three rows yields three receipts sharing the same ClaveNomina.
                    foreach (DataRow row in NominadtBook.Rows)
                    {
                        // Read before the new row is added, so NUM_DOC runs 1, 2, 3… across all
                        // calls. Example: with 4 receipts already present, the next gets NUM_DOC
                        // 5. This holds only while rows are appended and none are removed from
                        // gRecibos.
                        int RowIndex = data.Tables["gRecibos"].Rows.Count;
                        DataRow gRecibosRow = data.Tables["gRecibos"].NewRow();
                        gRecibosRow["NUM_DOC"] = RowIndex + 1;
                        // The "H" specifier gives the hour without a leading zero, so 9 AM is
                        // written as "9:05:07" rather than "09:05:07".
                        gRecibosRow["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                        // Stamps the initials of the current global user; GLOBAL.gUsuario must be
                        // set before import, otherwise this line throws a NullReferenceException.
                        gRecibosRow["USUARIO"] = GLOBAL.gUsuario.Iniciales;
                        gRecibosRow["NUMDOCPADRE"] = 0;
                        gRecibosRow["BLQPADRE"] = 0;
                        gRecibosRow["CONT_ENC"] = 1;

                        // Uses the per-table key computed above rather than the row's own
                        // ClaveNominaSAT value.
                        gRecibosRow["ClaveNomina"] = ClaveNomina;
                        // Every field from here on follows the same rule: copy the "…SAT" column
                        // when the source table has it, otherwise store DBNull, so a column
                        // missing from the helper's table never throws. The column check uses
                        // row.Table and gives the same answer for every row of one table. A copied
                        // value may itself be DBNull, and a value that cannot be converted to the
                        // gRecibos column's type makes the assignment throw.
                        gRecibosRow["TipoNomina"] = row.Table.Columns.Contains("TipoNominaSAT") ? row["TipoNominaSAT"] : DBNull.Value;
                        gRecibosRow["EmisorCurp"] = row.Table.Columns.Contains("EmisorCurpSAT") ? row["EmisorCurpSAT"] : DBNull.Value;
                        gRecibosRow["Sindicalizado"] = row.Table.Columns.Contains("SindicalizadoSAT") ? row["SindicalizadoSAT"] : DBNull.Value;
                        gRecibosRow["ClaveEntFed"] = row.Table.Columns.Contains("ClaveEntFedSAT") ? row["ClaveEntFedSAT"] : DBNull.Value;
                        gRecibosRow["SubRFCLabora"] = row.Table.Columns.Contains("SubRFCLaboraSAT") ? row["SubRFCLaboraSAT"] : DBNull.Value;
                        gRecibosRow["TipoOtroPago"] = row.Table.Columns.Contains("TipoOtroPagoSAT") ? row["TipoOtroPagoSAT"] : DBNull.Value;
                        gRecibosRow["OtroPagoClave"] = row.Table.Columns.Contains("OtroPagoClaveSAT") ? row["OtroPagoClaveSAT"] : DBNull.Value;
                        gRecibosRow["Version"] = row.Table.Columns.Contains("VersionSAT") ? row["VersionSAT"] : DBNull.Value;
                        gRecibosRow["Series_Folios"] = row.Table.Columns.Contains("Series_FoliosSAT") ? row["Series_FoliosSAT"] : DBNull.Value;
                        gRecibosRow["ConceptoPago"] = row.Table.Columns.Contains("ConceptoPagoSAT") ? row["ConceptoPagoSAT"] : DBNull.Value;
                        gRecibosRow["FormaPago"] = row.Table.Columns.Contains("FormaPagoSAT") ? row["FormaPagoSAT"] : DBNull.Value;
                        gRecibosRow["CondicionesDePago"] = row.Table.Columns.Contains("CondicionesDePagoSAT") ? row["CondicionesDePagoSAT"] : DBNull.Value;
                        gRecibosRow["MetodoPago"] = row.Table.Columns.Contains("MetodoPagoSAT") ? row["MetodoPagoSAT"] : DBNull.Value;
                        gRecibosRow["ErrorMessage"] = row.Table.Columns.Contains("ErrorMessageSAT") ? row["ErrorMessageSAT"] : DBNull.Value;
                        gRecibosRow["NoInterior"] = row.Table.Columns.Contains("NoInteriorSAT") ? row["NoInteriorSAT"] : DBNull.Value;
                        gRecibosRow["IdOperation"] = row.Table.Columns.Contains("IdOperationSAT") ? row["IdOperationSAT"] : DBNull.Value;
                        gRecibosRow["Folio"] = row.Table.Columns.Contains("FolioSAT") ? row["FolioSAT"] : DBNull.Value;
                        gRecibosRow["TipoRegimen"] = row.Table.Columns.Contains("TipoRegimenSAT") ? row["TipoRegimenSAT"] : DBNull.Value;
                        gRecibosRow["TipoPercepcion_Deduccion"] = row.Table.Columns.Contains("TipoPercepcion_DeduccionSAT") ? row["TipoPercepcion_DeduccionSAT"] : DBNull.Value;
                        gRecibosRow["TipoMovimiento"] = row.Table.Columns.Contains("TipoMovimientoSAT") ? row["TipoMovimientoSAT"] : DBNull.Value;
                        gRecibosRow["TipoJornada"] = row.Table.Columns.Contains("TipoJornadaSAT") ? row["TipoJornadaSAT"] : DBNull.Value;
                        gRecibosRow["TipoHorasExtra"] = row.Table.Columns.Contains("TipoHorasExtraSAT") ? row["TipoHorasExtraSAT"] : DBNull.Value;
                        gRecibosRow["TipoContrato"] = row.Table.Columns.Contains("TipoContratoSAT") ? row["TipoContratoSAT"] : DBNull.Value;
                        gRecibosRow["Sucursal"] = row.Table.Columns.Contains("SucursalSAT") ? row["SucursalSAT"] : DBNull.Value;
                        gRecibosRow["Serie"] = row.Table.Columns.Contains("SerieSAT") ? row["SerieSAT"] : DBNull.Value;
                        gRecibosRow["RiesgoPuesto"] = row.Table.Columns.Contains("RiesgoPuestoSAT") ? row["RiesgoPuestoSAT"] : DBNull.Value;
                        gRecibosRow["RFC"] = row.Table.Columns.Contains("RFCSAT") ? row["RFCSAT"] : DBNull.Value;
                        gRecibosRow["RegistroPatronal"] = row.Table.Columns.Contains("RegistroPatronalSAT") ? row["RegistroPatronalSAT"] : DBNull.Value;
                        gRecibosRow["RfcPatronOrigen"] = row.Table.Columns.Contains("RfcPatronOrigenSAT") ? row["RfcPatronOrigenSAT"] : DBNull.Value;
                        gRecibosRow["Referencia"] = row.Table.Columns.Contains("ReferenciaSAT") ? row["ReferenciaSAT"] : DBNull.Value;
                        gRecibosRow["RazonSocial"] = row.Table.Columns.Contains("RazonSocialSAT") ? row["RazonSocialSAT"] : DBNull.Value;
                        gRecibosRow["Puesto"] = row.Table.Columns.Contains("PuestoSAT") ? row["PuestoSAT"] : DBNull.Value;
                        gRecibosRow["PeriodicidadPago"] = row.Table.Columns.Contains("PeriodicidadPagoSAT") ? row["PeriodicidadPagoSAT"] : DBNull.Value;
                        gRecibosRow["Pais"] = row.Table.Columns.Contains("PaisSAT") ? row["PaisSAT"] : DBNull.Value;
                        gRecibosRow["NumSeguridadSocial"] = row.Table.Columns.Contains("NumSeguridadSocialSAT") ? row["NumSeguridadSocialSAT"] : DBNull.Value;
                        gRecibosRow["NumEmpleado"] = row.Table.Columns.Contains("NumEmpleadoSAT") ? row["NumEmpleadoSAT"] : DBNull.Value;
                        gRecibosRow["NoExterior"] = row.Table.Columns.Contains("NoExteriorSAT") ? row["NoExteriorSAT"] : DBNull.Value;
                        gRecibosRow["NoControl"] = row.Table.Columns.Contains("NoControlSAT") ? row["NoControlSAT"] : DBNull.Value;
                        gRecibosRow["Municipio"] = row.Table.Columns.Contains("MunicipioSAT") ? row["MunicipioSAT"] : DBNull.Value;
                        gRecibosRow["Moneda"] = row.Table.Columns.Contains("MonedaSAT") ? row["MonedaSAT"] : DBNull.Value;
                        gRecibosRow["Localidad"] = row.Table.Columns.Contains("LocalidadSAT") ? row["LocalidadSAT"] : DBNull.Value;
                        gRecibosRow["Estado"] = row.Table.Columns.Contains("EstadoSAT") ? row["EstadoSAT"] : DBNull.Value;
                        gRecibosRow["Email"] = row.Table.Columns.Contains("EmailSAT") ? row["EmailSAT"] : DBNull.Value;
                        gRecibosRow["Departamento"] = row.Table.Columns.Contains("DepartamentoSAT") ? row["DepartamentoSAT"] : DBNull.Value;
                        gRecibosRow["CURP"] = row.Table.Columns.Contains("CURPSAT") ? row["CURPSAT"] : DBNull.Value;
                        gRecibosRow["Concepto"] = row.Table.Columns.Contains("ConceptoSAT") ? row["ConceptoSAT"] : DBNull.Value;
                        gRecibosRow["Colonia"] = row.Table.Columns.Contains("ColoniaSAT") ? row["ColoniaSAT"] : DBNull.Value;
                        gRecibosRow["CodigoPostal"] = row.Table.Columns.Contains("CodigoPostalSAT") ? row["CodigoPostalSAT"] : DBNull.Value;
                        gRecibosRow["Clave"] = row.Table.Columns.Contains("ClaveSAT") ? row["ClaveSAT"] : DBNull.Value;
                        gRecibosRow["CLABE"] = row.Table.Columns.Contains("CLABESAT") ? row["CLABESAT"] : DBNull.Value;
                        gRecibosRow["Calle"] = row.Table.Columns.Contains("CalleSAT") ? row["CalleSAT"] : DBNull.Value;
                        gRecibosRow["Banco"] = row.Table.Columns.Contains("BancoSAT") ? row["BancoSAT"] : DBNull.Value;
                        gRecibosRow["CuentaBancaria"] = row.Table.Columns.Contains("CuentaBancariaSAT") ? row["CuentaBancariaSAT"] : DBNull.Value;
                        gRecibosRow["Antiguedad"] = row.Table.Columns.Contains("AntiguedadSAT") ? row["AntiguedadSAT"] : DBNull.Value;
                        gRecibosRow["OrigenRecurso"] = row.Table.Columns.Contains("OrigenRecursoSAT") ? row["OrigenRecursoSAT"] : DBNull.Value;
                        gRecibosRow["OtroPagoConcepto"] = row.Table.Columns.Contains("OtroPagoConceptoSAT") ? row["OtroPagoConceptoSAT"] : DBNull.Value;
                        // Copied as the raw source value, with no date formatting.
                        gRecibosRow["FechaPago"] = row.Table.Columns.Contains("FechaPagoSAT") ? row["FechaPagoSAT"] : DBNull.Value;
                        gRecibosRow["FechaInicioRelLaboral"] = row.Table.Columns.Contains("FechaInicioRelLaboralSAT") ? row["FechaInicioRelLaboralSAT"] : DBNull.Value;
                        if (gRecibosRow["FechaInicioRelLaboral"] != DBNull.Value) gRecibosRow["FechaInicioRelLaboralSAT"] = Convert.ToDateTime(row["FechaInicioRelLaboralSAT"]).ToString("yyyy-MM-dd H:mm:ss");
                        // Like FechaPago, the period start and end dates are copied without
                        // reformatting.
                        gRecibosRow["FechaInicialPago"] = row.Table.Columns.Contains("FechaInicialPagoSAT") ? row["FechaInicialPagoSAT"] : DBNull.Value;
                        gRecibosRow["FechaFinalPago"] = row.Table.Columns.Contains("FechaFinalPagoSAT") ? row["FechaFinalPagoSAT"] : DBNull.Value;
                        gRecibosRow["IsInGuardata"] = row.Table.Columns.Contains("IsInGuardataSAT") ? row["IsInGuardataSAT"] : DBNull.Value;
                        gRecibosRow["IsCanceled"] = row.Table.Columns.Contains("IsCanceledSAT") ? row["IsCanceledSAT"] : DBNull.Value;
                        gRecibosRow["IdBitacora"] = row.Table.Columns.Contains("IdBitacoraSAT") ? row["IdBitacoraSAT"] : DBNull.Value;
                        gRecibosRow["Procesado"] = row.Table.Columns.Contains("ProcesadoSAT") ? row["ProcesadoSAT"] : DBNull.Value;
                        // Total and Subtotal are copied per row as they appear in the source
                        // table.
                        gRecibosRow["Total"] = row.Table.Columns.Contains("TotalSAT") ? row["TotalSAT"] : DBNull.Value;
                        gRecibosRow["TipoIncapacidad"] = row.Table.Columns.Contains("TipoIncapacidadSAT") ? row["TipoIncapacidadSAT"] : DBNull.Value;
                        gRecibosRow["TipodeCambio"] = row.Table.Columns.Contains("TipodeCambioSAT") ? row["TipodeCambioSAT"] : DBNull.Value;
                        gRecibosRow["Subtotal"] = row.Table.Columns.Contains("SubtotalSAT") ? row["SubtotalSAT"] : DBNull.Value;
                        gRecibosRow["SalarioDiarioIntegrado"] = row.Table.Columns.Contains("SalarioDiarioIntegradoSAT") ? row["SalarioDiarioIntegradoSAT"] : DBNull.Value;
                        gRecibosRow["SalarioBaseCotApor"] = row.Table.Columns.Contains("SalarioBaseCotAporSAT") ? row["SalarioBaseCotAporSAT"] : DBNull.Value;
                        gRecibosRow["NumDiasPagados"] = row.Table.Columns.Contains("NumDiasPagadosSAT") ? row["NumDiasPagadosSAT"] : DBNull.Value;
                        gRecibosRow["IVAImporte"] = row.Table.Columns.Contains("IVAImporteSAT") ? row["IVAImporteSAT"] : DBNull.Value;
                        gRecibosRow["ImportePagadoHorasExtra"] = row.Table.Columns.Contains("ImportePagadoHorasExtraSAT") ? row["ImportePagadoHorasExtraSAT"] : DBNull.Value;
                        gRecibosRow["ImporteGravado"] = row.Table.Columns.Contains("ImporteGravadoSAT") ? row["ImporteGravadoSAT"] : DBNull.Value;
                        gRecibosRow["ImporteExento"] = row.Table.Columns.Contains("ImporteExentoSAT") ? row["ImporteExentoSAT"] : DBNull.Value;
                        gRecibosRow["HorasExtra"] = row.Table.Columns.Contains("HorasExtraSAT") ? row["HorasExtraSAT"] : DBNull.Value;
                        gRecibosRow["DiasIncapacidad"] = row.Table.Columns.Contains("DiasIncapacidadSAT") ? row["DiasIncapacidadSAT"] : DBNull.Value;
                        gRecibosRow["DiasHorasExtra"] = row.Table.Columns.Contains("DiasHorasExtraSAT") ? row["DiasHorasExtraSAT"] : DBNull.Value;
                        gRecibosRow["DescuentoIncapacidad"] = row.Table.Columns.Contains("DescuentoIncapacidadSAT") ? row["DescuentoIncapacidadSAT"] : DBNull.Value;
                        gRecibosRow["MontoRecursoPropio"] = row.Table.Columns.Contains("MontoRecursoPropioSAT") ? row["MontoRecursoPropioSAT"] : DBNull.Value;
                        gRecibosRow["SubPorcentajeTiempo"] = row.Table.Columns.Contains("SubPorcentajeTiempoSAT") ? row["SubPorcentajeTiempoSAT"] : DBNull.Value;
                        gRecibosRow["AccionValorMercado"] = row.Table.Columns.Contains("AccionValorMercadoSAT") ? row["AccionValorMercadoSAT"] : DBNull.Value;
                        gRecibosRow["AccionPrecioAlOtorgarse"] = row.Table.Columns.Contains("AccionPrecioAlOtorgarseSAT") ? row["AccionPrecioAlOtorgarseSAT"] : DBNull.Value;
                        gRecibosRow["JubTotalPagado"] = row.Table.Columns.Contains("JubTotalPagadoSAT") ? row["JubTotalPagadoSAT"] : DBNull.Value;
                        gRecibosRow["JubTotalParcialidad"] = row.Table.Columns.Contains("JubTotalParcialidadSAT") ? row["JubTotalParcialidadSAT"] : DBNull.Value;
                        gRecibosRow["JubMontoDiario"] = row.Table.Columns.Contains("JubMontoDiarioSAT") ? row["JubMontoDiarioSAT"] : DBNull.Value;
                        gRecibosRow["JubIngresoAcumulable"] = row.Table.Columns.Contains("JubIngresoAcumulableSAT") ? row["JubIngresoAcumulableSAT"] : DBNull.Value;
                        gRecibosRow["JubIngresoNoAcumulable"] = row.Table.Columns.Contains("JubIngresoNoAcumulableSAT") ? row["JubIngresoNoAcumulableSAT"] : DBNull.Value;
                        gRecibosRow["SepTotalPagado"] = row.Table.Columns.Contains("SepTotalPagadoSAT") ? row["SepTotalPagadoSAT"] : DBNull.Value;
                        gRecibosRow["SepNumAniosServicio"] = row.Table.Columns.Contains("SepNumAniosServicioSAT") ? row["SepNumAniosServicioSAT"] : DBNull.Value;
                        gRecibosRow["SepUltimoSueldoMensOrd"] = row.Table.Columns.Contains("SepUltimoSueldoMensOrdSAT") ? row["SepUltimoSueldoMensOrdSAT"] : DBNull.Value;
                        gRecibosRow["SepIngresoAcumulable"] = row.Table.Columns.Contains("SepIngresoAcumulableSAT") ? row["SepIngresoAcumulableSAT"] : DBNull.Value;
                        gRecibosRow["SepIngresoNoAcumulable"] = row.Table.Columns.Contains("SepIngresoNoAcumulableSAT") ? row["SepIngresoNoAcumulableSAT"] : DBNull.Value;
                        gRecibosRow["OtroPagoImporte"] = row.Table.Columns.Contains("OtroPagoImporteSAT") ? row["OtroPagoImporteSAT"] : DBNull.Value;
                        gRecibosRow["OtroPagoSubsidioCausado"] = row.Table.Columns.Contains("OtroPagoSubsidioCausadoSAT") ? row["OtroPagoSubsidioCausadoSAT"] : DBNull.Value;
                        gRecibosRow["CompensacionSaldoAFavor"] = row.Table.Columns.Contains("CompensacionSaldoAFavorSAT") ? row["CompensacionSaldoAFavorSAT"] : DBNull.Value;
                        gRecibosRow["CompensacionAnio"] = row.Table.Columns.Contains("CompensacionAnioSAT") ? row["CompensacionAnioSAT"] : DBNull.Value;
                        gRecibosRow["CompensacionRemanenteSalFav"] = row.Table.Columns.Contains("CompensacionRemanenteSalFavSAT") ? row["CompensacionRemanenteSalFavSAT"] : DBNull.Value;
                        gRecibosRow["DeduccionImporte"] = row.Table.Columns.Contains("DeduccionImporteSAT") ? row["DeduccionImporteSAT"] : DBNull.Value;
                        gRecibosRow["ImporteMonetario"] = row.Table.Columns.Contains("ImporteMonetarioSAT") ? row["ImporteMonetarioSAT"] : DBNull.Value;
                        // Adds the row to the same table it was created from; after this,
                        // Rows.Count grows by one, which is what gives the next iteration its
                        // NUM_DOC. Any constraint on gRecibos is checked at this point.
                        gRecibosRow.Table.Rows.Add(gRecibosRow);
                    }
                }
            }
        }
        /// <summary>
        /// Completes the last gMaestra row from a Cfd32 comprobante and a
        /// CFDLib.Entities.NominaEntity built by CreateNominaObject. It does not touch Total,
        /// Subtotal or Descuento.
        /// </summary>
        public void FillgMaestraObjectWithRecibo(string FileName)
        {
            // The last row is the one written to; gMaestra must already have at least one row.
            int maxGmaestraRows = data.Tables["gMaestra"].Rows.Count;
            CFDLib.Entities.NominaEntity nomina = CreateNominaObject(FileName);
            var CFDIObject = CFDlibSerializer.Entities.Cfd32.Comprobante.LoadFromFile(FileName);
            // The first concept's description is used as TipoNomina; a comprobante with no
            // concepts throws on Conceptos[0].
            data.Tables["gMaestra"].Rows[maxGmaestraRows - 1]["TipoNomina"] = CFDIObject.Conceptos[0].descripcion;
            // The key combines the receptor RFC, employee number, pay-period start and end, the
            // first concept description and the last row's UUID; it must run after the UUID has
            // been stored on that row.
            data.Tables["gMaestra"].Rows[maxGmaestraRows - 1]["ClaveNomina"] = CrearClaveNomina(CFDIObject.Receptor.rfc, nomina.NumEmpleado, nomina.FechaInicialPago, nomina.FechaFinalPago, CFDIObject.Conceptos[0].descripcion, data.Tables["gMaestra"].Rows[maxGmaestraRows - 1]["UUID"].ToString());

            // Period and pay date come from the nomina entity, not from the comprobante.
            data.Tables["gMaestra"].Rows[maxGmaestraRows - 1]["PeriodicidadPago"] = nomina.PeriodicidadPago;
            data.Tables["gMaestra"].Rows[maxGmaestraRows - 1]["FechaPago"] = nomina.FechaPago;
        }
        /// <summary>
        /// Same steps as FillgMaestraObjectWithRecibo, but the file is deserialized as a Cfd33
        /// comprobante, whose members are PascalCase (Descripcion, Rfc).
        /// </summary>
        public void FillgMaestraObjectWithRecibo3_3(string FileName)
        {
            int maxGmaestraRows = data.Tables["gMaestra"].Rows.Count;
            CFDLib.Entities.NominaEntity nomina = CreateNominaObject(FileName);
            var CFDIObject = CFDlibSerializer.Entities.Cfd33.Comprobante.LoadFromFile(FileName);
            // Requires at least one concept, as in the Cfd32 variant.
            data.Tables["gMaestra"].Rows[maxGmaestraRows - 1]["TipoNomina"] = CFDIObject.Conceptos[0].Descripcion;
            // Key inputs are the same as in the Cfd32 variant, so both produce comparable keys for
            // the same data.
            data.Tables["gMaestra"].Rows[maxGmaestraRows - 1]["ClaveNomina"] = CrearClaveNomina(CFDIObject.Receptor.Rfc, nomina.NumEmpleado, nomina.FechaInicialPago, nomina.FechaFinalPago, CFDIObject.Conceptos[0].Descripcion, data.Tables["gMaestra"].Rows[maxGmaestraRows - 1]["UUID"].ToString());

            data.Tables["gMaestra"].Rows[maxGmaestraRows - 1]["PeriodicidadPago"] = nomina.PeriodicidadPago;
            data.Tables["gMaestra"].Rows[maxGmaestraRows - 1]["FechaPago"] = nomina.FechaPago;

        }

        /// <summary>
        /// Cfd32 variant for the Nomina12 entity: the comprobante is loaded first because
        /// CreateNomina12Object takes it as an argument, and employee data is read from
        /// nomina.Receptor.
        /// </summary>
        public void FillgMaestraObjectWithRecibo12(string FileName)
        {
            int maxGmaestraRows = data.Tables["gMaestra"].Rows.Count;
            var CFDIObject = CFDlibSerializer.Entities.Cfd32.Comprobante.LoadFromFile(FileName);
            // Must follow LoadFromFile, since the loaded comprobante is passed in.
            CFDLib.Entities.Complementos.Nomina12.NominaEntity nomina = CreateNomina12Object(FileName, CFDIObject);
            data.Tables["gMaestra"].Rows[maxGmaestraRows - 1]["TipoNomina"] = CFDIObject.Conceptos[0].descripcion;
            // The employee number and pay periodicity come from nomina.Receptor here, unlike the
            // flat NominaEntity used above.
            data.Tables["gMaestra"].Rows[maxGmaestraRows - 1]["ClaveNomina"] = CrearClaveNomina(CFDIObject.Receptor.rfc, nomina.Receptor.NumEmpleado, nomina.FechaInicialPago, nomina.FechaFinalPago, CFDIObject.Conceptos[0].descripcion, data.Tables["gMaestra"].Rows[maxGmaestraRows - 1]["UUID"].ToString());

            data.Tables["gMaestra"].Rows[maxGmaestraRows - 1]["PeriodicidadPago"] = nomina.Receptor.PeriodicidadPago;
            data.Tables["gMaestra"].Rows[maxGmaestraRows - 1]["FechaPago"] = nomina.FechaPago;
            // Total is perceptions plus other payments minus deductions. Example: 1000 + 50 - 200
            // = 850. It is computed from the nomina totals, not read from the comprobante.
            data.Tables["gMaestra"].Rows[maxGmaestraRows - 1]["Total"] = nomina.TotalPercepciones + nomina.TotalOtrosPagos - nomina.TotalDeducciones;
            // Subtotal leaves out deductions; with the numbers above it is 1050, so Subtotal -
            // Descuento always equals Total.
            data.Tables["gMaestra"].Rows[maxGmaestraRows - 1]["Subtotal"] = nomina.TotalPercepciones + nomina.TotalOtrosPagos;
            // Descuento holds the deductions alone, 200 in the example above.
            data.Tables["gMaestra"].Rows[maxGmaestraRows - 1]["Descuento"] = nomina.TotalDeducciones;
        }

        /// <summary>
        /// Cfd33 variant of FillgMaestraObjectWithRecibo12, building the entity with
        /// CreateNomina12Object3_3 from the Cfd33 comprobante.
        /// </summary>
        public void FillgMaestraObjectWithRecibo12_3_3(string FileName)
        {
            int maxGmaestraRows = data.Tables["gMaestra"].Rows.Count;
            var CFDIObject = CFDlibSerializer.Entities.Cfd33.Comprobante.LoadFromFile(FileName);
            // Must run after the Cfd33 comprobante is loaded, since it takes that object as an
            // argument.
            CFDLib.Entities.Complementos.Nomina12.NominaEntity nomina = CreateNomina12Object3_3(FileName, CFDIObject);
            data.Tables["gMaestra"].Rows[maxGmaestraRows - 1]["TipoNomina"] = CFDIObject.Conceptos[0].Descripcion;
            // Same key inputs as the Cfd32 Nomina12 variant, read through the Cfd33 members.
            data.Tables["gMaestra"].Rows[maxGmaestraRows - 1]["ClaveNomina"] = CrearClaveNomina(CFDIObject.Receptor.Rfc, nomina.Receptor.NumEmpleado, nomina.FechaInicialPago, nomina.FechaFinalPago, CFDIObject.Conceptos[0].Descripcion, data.Tables["gMaestra"].Rows[maxGmaestraRows - 1]["UUID"].ToString());

            data.Tables["gMaestra"].Rows[maxGmaestraRows - 1]["PeriodicidadPago"] = nomina.Receptor.PeriodicidadPago;
            data.Tables["gMaestra"].Rows[maxGmaestraRows - 1]["FechaPago"] = nomina.FechaPago;
            // Same formula as the Cfd32 Nomina12 variant: Total = perceptions + other payments -
            // deductions, with Subtotal and Descuento set so that Subtotal - Descuento = Total.
            data.Tables["gMaestra"].Rows[maxGmaestraRows - 1]["Total"] = nomina.TotalPercepciones + nomina.TotalOtrosPagos - nomina.TotalDeducciones;
            data.Tables["gMaestra"].Rows[maxGmaestraRows - 1]["Subtotal"] = nomina.TotalPercepciones + nomina.TotalOtrosPagos;
            data.Tables["gMaestra"].Rows[maxGmaestraRows - 1]["Descuento"] = nomina.TotalDeducciones;
        }

    }
}
