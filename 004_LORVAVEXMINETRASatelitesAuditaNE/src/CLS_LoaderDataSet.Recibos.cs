/*
 * Turns payroll receipt comprobantes into rows of the gMaestra, gComprobanteENC and gRecibos
 * tables held in data. Load_gRecibos_32_33_40 first brings a 3.3 or 4.0 comprobante down to the
 * 3.2 shape through the two LoadComprobanteNomina converters, so the payroll book readers receive
 * one input type. It then takes a list of tables from a version 1.2 or 1.1 reader. The first
 * table's header values overwrite the existing master and header rows, and each later table gets a
 * new document through InsertGenericDOC. Every row of every table is then copied column by column
 * into gRecibos, tagged with the operation and comprobante ids in force at that moment.
 */
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion
{
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using System.Data;

    using static LORVAVEX.EVRERA.GLOBAL;

    public partial class CLS_LoaderDataSet
    {
        /// <summary>
        /// IdMaestra and IdComprobante are 1-based positions into gMaestra and gComprobanteENC, so
        /// a value of 1 reads the first row and 0 throws. Of the three comprobante arguments, only
        /// the one matching the master row's Version is read. Ds is used only to pick the payroll
        /// reader, and XMLFile is passed only to the 1.2 reader.
        /// </summary>
        private void Load_gRecibos_32_33_40(string XMLFile, LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante Comprobante32, LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.Comprobante Comprobante33, CFDlibSerializer.Entities.Cfd40.Comprobante Comprobante40, int IdMaestra, int IdComprobante, DataSet Ds)
        {
            try
            {
                // This empty 3.2 instance stays in use when Version is none of "3.2", "3.3" or
                // "4.0", so the readers then receive a comprobante with no data in it.
                LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante Comprobante = new LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante();
                string version = "";
                // The Origen test is an exact string comparison, accent included; any other origin
                // returns before anything is read or written.
                if (data.Tables["gMaestra"].Rows[IdMaestra - 1]["Origen"].ToString() == "Recibos de Nómina")
                {
                    // All three checks test the same Version value, so at most one branch runs
                    // even though they are separate ifs.
                    if (data.Tables["gMaestra"].Rows[IdMaestra - 1]["Version"].ToString() == "3.2")
                    {
                        Comprobante = Comprobante32;
                    }
                    if (data.Tables["gMaestra"].Rows[IdMaestra - 1]["Version"].ToString() == "3.3")
                    {
                        // A 3.3 comprobante is rebuilt as a new 3.2 object rather than used
                        // directly, because the readers below take the 3.2 type.
                        Comprobante = LoadComprobanteNomina33to32(Comprobante33);
                    }
                    if (data.Tables["gMaestra"].Rows[IdMaestra - 1]["Version"].ToString() == "4.0")
                    {
                        Comprobante = LoadComprobanteNomina40to32(Comprobante40);
                    }
                }
                else
                {
                    return;
                }

                // These copies exist because both values are passed by ref to InsertGenericDOC
                // below. Every gRecibos row added after that call uses whatever values the call
                // leaves behind, while IdMaestra and IdComprobante keep pointing at the original
                // rows.
                int IdOperation = IdMaestra;
                int ComprobanteId = IdComprobante;
                List<DataTable> DataTables = new List<DataTable>();
                // A null Ds, a missing or empty Nomina table, or a Nomina table without a Version
                // column leaves DataTables empty, and the method then ends without writing
                // anything.
                if (Ds != null && Ds.Tables.Contains("Nomina") && Ds.Tables["Nomina"].Rows.Count > 0)
                {
                    if (Ds.Tables["Nomina"].Columns.Contains("Version"))
                    {
                        // Only the first Nomina row's Version decides the reader. Any other value,
                        // empty included, goes to the 1.1 reader, which does not receive the XML
                        // file path.
                        if (Ds.Tables["Nomina"].Rows[0]["Version"].ToString() == "1.2")
                        {
                            version = "1.2";
                            DataTables = GetNomina12BookDataSet_List(XMLFile, Comprobante, data.Tables["gMaestra"].Rows[IdMaestra - 1]["UUID"].ToString());
                        }
                        else
                        {
                            version = "1.1";
                            DataTables = GetNominaBookDataSet_List(Comprobante, data.Tables["gMaestra"].Rows[IdMaestra - 1]["UUID"].ToString());
                        }
                    }
                }
                if (DataTables.Count > 0)
                {
                    // cont2 numbers the returned tables from 1. Table 1 rewrites the existing
                    // master and header rows; tables 2 and up create new documents and get the
                    // suffixes below.
                    int cont2 = 1;
                    foreach (DataTable DataTable in DataTables)
                    {
                        // Both rows are fetched by the unchanged parameter positions, so
                        // MaestraRow is always the original master row, and its UUID is the base
                        // one even for later tables.
                        DataRow MaestraRow = data.Tables["gMaestra"].Rows[IdMaestra - 1];
                        DataRow ComprobanteRow = data.Tables["gComprobanteENC"].Rows[IdComprobante - 1];

                        // Header values come only from the table's first row. A DBNull value
                        // becomes an empty string, and a table with no rows throws here, which
                        // ends up in the catch below.
                        string ClaveNomina = DataTable.Rows[0]["ClaveNomina"] != DBNull.Value ? DataTable.Rows[0]["ClaveNomina"].ToString() : string.Empty;
                        string TipoNomina = DataTable.Rows[0]["TipoNomina"] != DBNull.Value ? DataTable.Rows[0]["TipoNomina"].ToString() : string.Empty;

                        // Later tables get a counter appended wherever the hyphen-free UUID
                        // appears in the clave. For example, with UUID "1A2B-3C4D" and cont2 = 2,
                        // "X1A2B3C4D" becomes "X1A2B3C4D1", and cont2 = 3 gives "X1A2B3C4D2".
                        if (cont2 > 1)
                            ClaveNomina = ClaveNomina.Replace(data.Tables["gMaestra"].Rows[IdMaestra - 1]["UUID"].ToString().Replace("-", ""), string.Format("{0}{1}", data.Tables["gMaestra"].Rows[IdMaestra - 1]["UUID"].ToString().Replace("-", ""), (cont2 - 1).ToString()));

                        // The pattern uses H, which gives an unpadded 24-hour hour, so nine
                        // o'clock comes out as "9:05:00" rather than "09:05:00"; a DBNull value
                        // gives an empty string.
                        string FechaPago = DataTable.Rows[0]["FechaPago"] != DBNull.Value ? Convert.ToDateTime(DataTable.Rows[0]["FechaPago"]).ToString("yyyy-MM-dd H:mm:ss") : string.Empty;
                        string PeriodicidadPago = DataTable.Rows[0]["PeriodicidadPago"] != DBNull.Value ? DataTable.Rows[0]["PeriodicidadPago"].ToString() : string.Empty;

                        // The value is turned into a string and then parsed with the current
                        // culture's number format, and DBNull counts as 0.
                        double Total = DataTable.Rows[0]["Total"] != DBNull.Value ? Convert.ToDouble(DataTable.Rows[0]["Total"].ToString()) : 0;
                        double Subtotal = DataTable.Rows[0]["Subtotal"] != DBNull.Value ? Convert.ToDouble(DataTable.Rows[0]["Subtotal"].ToString()) : 0;
                        // The discount is not read from the source but derived from the two
                        // totals. For example, Subtotal 1000 and Total 850 give Descuento 150; if
                        // Total is missing it counts as 0, so Descuento equals Subtotal.
                        double Descuento = Subtotal - Total;

                        // The first table writes its totals and payroll keys into the rows that
                        // already exist for this comprobante instead of creating new ones.
                        if (cont2 == 1)
                        {
                            MaestraRow["Subtotal"] = Subtotal;
                            MaestraRow["Total"] = Total;
                            MaestraRow["Descuento"] = Descuento;
                            MaestraRow["ClaveNomina"] = ClaveNomina;
                            MaestraRow["TipoNomina"] = TipoNomina;
                            MaestraRow["PeriodicidadPago"] = PeriodicidadPago;
                            MaestraRow["FechaPago"] = FechaPago;
                            // AcceptChanges on the whole table marks every pending change in
                            // gMaestra as unchanged, not only the edits to this row.
                            data.Tables["gMaestra"].AcceptChanges();
                            ComprobanteRow["Subtotal"] = Subtotal;
                            ComprobanteRow["Total"] = Total;
                            data.Tables["gComprobanteENC"].AcceptChanges();
                        }
                        else
                        {
                            // The new document's UUID is the base UUID plus a hyphen and the
                            // table's 1-based position after the first, so "1A2B-3C4D" becomes
                            // "1A2B-3C4D-1" for the second table.
                            string cUUID = string.Format("{0}-{1}", MaestraRow["UUID"].ToString(), (cont2 - 1));
                            // The ids go by ref so the rows added below can carry values this call
                            // sets. The false, DateTime.MinValue, 0m and "" arguments are fixed
                            // for every payroll document created here.
                            this.InsertGenericDOC(ref IdOperation, ref ComprobanteId, MaestraRow["UUID"].ToString(), cUUID, true, Subtotal, Total, Descuento, ClaveNomina, TipoNomina, false, DateTime.MinValue, 0m, "", PeriodicidadPago, FechaPago);
                        }
                        // Every row of the table, including the first one whose values already fed
                        // the header, becomes one gRecibos row.
                        foreach (DataRow ChildRow in DataTable.Rows)
                        {
                            // The count is read anew for each row, so NUM_DOC runs on without
                            // gaps. For example, a table already holding 5 rows gets NUM_DOC 6,
                            // then 7, and so on.
                            int dRows_Recibo = data.Tables["gRecibos"].Rows.Count;

                            DataRow Row = data.Tables["gRecibos"].NewRow();

                            Row["NUM_DOC"] = dRows_Recibo + 1;
                            // The creation time is the local clock at insert, stored as a string
                            // in the same unpadded-hour format as FechaPago.
                            Row["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                            Row["USUARIO"] = gUsuario.Iniciales;

                            // These three values are fixed for every receipt row written here.
                            Row["NUMDOCPADRE"] = 0;
                            Row["BLQPADRE"] = 0;
                            Row["CONT_ENC"] = 1;
                            // ClaveNomina comes from the header value, including any suffix added
                            // above, not from the child row, so all rows of one table share the
                            // same clave.
                            Row["ClaveNomina"] = ClaveNomina;
                            Row["ComprobanteId"] = ComprobanteId;
                            // Each field below follows the same rule: a column missing from the
                            // source table becomes DBNull, and a present column is copied as is,
                            // whatever its value.
                            Row["TipoNomina"] = ChildRow.Table.Columns.Contains("TipoNomina") ? ChildRow["TipoNomina"] : DBNull.Value;
                            Row["EmisorCurp"] = ChildRow.Table.Columns.Contains("EmisorCurp") ? ChildRow["EmisorCurp"] : DBNull.Value;
                            Row["Sindicalizado"] = ChildRow.Table.Columns.Contains("Sindicalizado") ? ChildRow["Sindicalizado"] : DBNull.Value;
                            Row["ClaveEntFed"] = ChildRow.Table.Columns.Contains("ClaveEntFed") ? ChildRow["ClaveEntFed"] : DBNull.Value;
                            Row["SubRFCLabora"] = ChildRow.Table.Columns.Contains("SubRFCLabora") ? ChildRow["SubRFCLabora"] : DBNull.Value;
                            Row["TipoOtroPago"] = ChildRow.Table.Columns.Contains("TipoOtroPago") ? ChildRow["TipoOtroPago"] : DBNull.Value;
                            Row["OtroPagoClave"] = ChildRow.Table.Columns.Contains("OtroPagoClave") ? ChildRow["OtroPagoClave"] : DBNull.Value;
                            Row["Version"] = ChildRow.Table.Columns.Contains("Version") ? ChildRow["Version"] : DBNull.Value;
                            Row["Series_Folios"] = ChildRow.Table.Columns.Contains("Series_Folios") ? ChildRow["Series_Folios"] : DBNull.Value;
                            Row["ConceptoPago"] = ChildRow.Table.Columns.Contains("ConceptoPago") ? ChildRow["ConceptoPago"] : DBNull.Value;
                            Row["FormaPago"] = ChildRow.Table.Columns.Contains("FormaPago") ? ChildRow["FormaPago"] : DBNull.Value;
                            Row["CondicionesDePago"] = ChildRow.Table.Columns.Contains("CondicionesDePago") ? ChildRow["CondicionesDePago"] : DBNull.Value;
                            Row["MetodoPago"] = ChildRow.Table.Columns.Contains("MetodoPago") ? ChildRow["MetodoPago"] : DBNull.Value;
                            Row["ErrorMessage"] = ChildRow.Table.Columns.Contains("ErrorMessage") ? ChildRow["ErrorMessage"] : DBNull.Value;
                            Row["NoInterior"] = ChildRow.Table.Columns.Contains("NoInterior") ? ChildRow["NoInterior"] : DBNull.Value;
                            // IdOperation is the value left by InsertGenericDOC for tables after
                            // the first, and the IdMaestra value for the first table.
                            Row["IdOperation"] = IdOperation;
                            Row["Folio"] = ChildRow.Table.Columns.Contains("Folio") ? ChildRow["Folio"] : DBNull.Value;
                            Row["TipoRegimen"] = ChildRow.Table.Columns.Contains("TipoRegimen") ? ChildRow["TipoRegimen"] : DBNull.Value;
                            Row["TipoPercepcion_Deduccion"] = ChildRow.Table.Columns.Contains("TipoPercepcion_Deduccion") ? ChildRow["TipoPercepcion_Deduccion"] : DBNull.Value;
                            Row["TipoMovimiento"] = ChildRow.Table.Columns.Contains("TipoMovimiento") ? ChildRow["TipoMovimiento"] : DBNull.Value;
                            Row["TipoJornada"] = ChildRow.Table.Columns.Contains("TipoJornada") ? ChildRow["TipoJornada"] : DBNull.Value;
                            Row["TipoHorasExtra"] = ChildRow.Table.Columns.Contains("TipoHorasExtra") ? ChildRow["TipoHorasExtra"] : DBNull.Value;
                            Row["TipoContrato"] = ChildRow.Table.Columns.Contains("TipoContrato") ? ChildRow["TipoContrato"] : DBNull.Value;
                            Row["Sucursal"] = ChildRow.Table.Columns.Contains("Sucursal") ? ChildRow["Sucursal"] : DBNull.Value;
                            Row["Serie"] = ChildRow.Table.Columns.Contains("Serie") ? ChildRow["Serie"] : DBNull.Value;
                            Row["RiesgoPuesto"] = ChildRow.Table.Columns.Contains("RiesgoPuesto") ? ChildRow["RiesgoPuesto"] : DBNull.Value;
                            Row["RFC"] = ChildRow.Table.Columns.Contains("RFC") ? ChildRow["RFC"] : DBNull.Value;
                            Row["RegistroPatronal"] = ChildRow.Table.Columns.Contains("RegistroPatronal") ? ChildRow["RegistroPatronal"] : DBNull.Value;
                            Row["RfcPatronOrigen"] = ChildRow.Table.Columns.Contains("RfcPatronOrigen") ? ChildRow["RfcPatronOrigen"] : DBNull.Value;
                            Row["Referencia"] = ChildRow.Table.Columns.Contains("Referencia") ? ChildRow["Referencia"] : DBNull.Value;
                            Row["RazonSocial"] = ChildRow.Table.Columns.Contains("RazonSocial") ? ChildRow["RazonSocial"] : DBNull.Value;
                            Row["Puesto"] = ChildRow.Table.Columns.Contains("Puesto") ? ChildRow["Puesto"] : DBNull.Value;
                            Row["PeriodicidadPago"] = ChildRow.Table.Columns.Contains("PeriodicidadPago") ? ChildRow["PeriodicidadPago"] : DBNull.Value;
                            Row["Pais"] = ChildRow.Table.Columns.Contains("Pais") ? ChildRow["Pais"] : DBNull.Value;
                            Row["NumSeguridadSocial"] = ChildRow.Table.Columns.Contains("NumSeguridadSocial") ? ChildRow["NumSeguridadSocial"] : DBNull.Value;
                            Row["NumEmpleado"] = ChildRow.Table.Columns.Contains("NumEmpleado") ? ChildRow["NumEmpleado"] : DBNull.Value;
                            Row["NoExterior"] = ChildRow.Table.Columns.Contains("NoExterior") ? ChildRow["NoExterior"] : DBNull.Value;
                            Row["NoControl"] = ChildRow.Table.Columns.Contains("NoControl") ? ChildRow["NoControl"] : DBNull.Value;
                            Row["Municipio"] = ChildRow.Table.Columns.Contains("Municipio") ? ChildRow["Municipio"] : DBNull.Value;
                            Row["Moneda"] = ChildRow.Table.Columns.Contains("Moneda") ? ChildRow["Moneda"] : DBNull.Value;
                            Row["Localidad"] = ChildRow.Table.Columns.Contains("Localidad") ? ChildRow["Localidad"] : DBNull.Value;
                            Row["Estado"] = ChildRow.Table.Columns.Contains("Estado") ? ChildRow["Estado"] : DBNull.Value;
                            Row["Email"] = ChildRow.Table.Columns.Contains("Email") ? ChildRow["Email"] : DBNull.Value;
                            Row["Departamento"] = ChildRow.Table.Columns.Contains("Departamento") ? ChildRow["Departamento"] : DBNull.Value;
                            Row["CURP"] = ChildRow.Table.Columns.Contains("CURP") ? ChildRow["CURP"] : DBNull.Value;
                            Row["Concepto"] = ChildRow.Table.Columns.Contains("Concepto") ? ChildRow["Concepto"] : DBNull.Value;
                            Row["Colonia"] = ChildRow.Table.Columns.Contains("Colonia") ? ChildRow["Colonia"] : DBNull.Value;
                            Row["CodigoPostal"] = ChildRow.Table.Columns.Contains("CodigoPostal") ? ChildRow["CodigoPostal"] : DBNull.Value;
                            Row["Clave"] = ChildRow.Table.Columns.Contains("Clave") ? ChildRow["Clave"] : DBNull.Value;
                            Row["CLABE"] = ChildRow.Table.Columns.Contains("CLABE") ? ChildRow["CLABE"] : DBNull.Value;
                            Row["Calle"] = ChildRow.Table.Columns.Contains("Calle") ? ChildRow["Calle"] : DBNull.Value;
                            Row["Banco"] = ChildRow.Table.Columns.Contains("Banco") ? ChildRow["Banco"] : DBNull.Value;
                            Row["CuentaBancaria"] = ChildRow.Table.Columns.Contains("CuentaBancaria") ? ChildRow["CuentaBancaria"] : DBNull.Value;
                            Row["Antiguedad"] = ChildRow.Table.Columns.Contains("Antiguedad") ? ChildRow["Antiguedad"] : DBNull.Value;
                            Row["OrigenRecurso"] = ChildRow.Table.Columns.Contains("OrigenRecurso") ? ChildRow["OrigenRecurso"] : DBNull.Value;
                            Row["OtroPagoConcepto"] = ChildRow.Table.Columns.Contains("OtroPagoConcepto") ? ChildRow["OtroPagoConcepto"] : DBNull.Value;
                            // FechaPago is copied raw here, unlike the header FechaPago above,
                            // which is reformatted.
                            Row["FechaPago"] = ChildRow.Table.Columns.Contains("FechaPago") ? ChildRow["FechaPago"] : DBNull.Value;
                            Row["FechaInicioRelLaboral"] = ChildRow.Table.Columns.Contains("FechaInicioRelLaboral") ? ChildRow["FechaInicioRelLaboral"] : DBNull.Value;
                            // When the start date is present it is reread from the source, parsed
                            // with Convert.ToDateTime under the current culture and stored as a
                            // formatted string; a value that does not parse throws.
                            if (Row["FechaInicioRelLaboral"] != DBNull.Value)
                                Row["FechaInicioRelLaboral"] = Convert.ToDateTime(ChildRow["FechaInicioRelLaboral"]).ToString("yyyy-MM-dd H:mm:ss");
                            Row["FechaInicialPago"] = ChildRow.Table.Columns.Contains("FechaInicialPago") ? ChildRow["FechaInicialPago"] : DBNull.Value;
                            Row["FechaFinalPago"] = ChildRow.Table.Columns.Contains("FechaFinalPago") ? ChildRow["FechaFinalPago"] : DBNull.Value;
                            Row["IsInGuardata"] = ChildRow.Table.Columns.Contains("IsInGuardata") ? ChildRow["IsInGuardata"] : DBNull.Value;
                            Row["IsCanceled"] = ChildRow.Table.Columns.Contains("IsCanceled") ? ChildRow["IsCanceled"] : DBNull.Value;
                            Row["IdBitacora"] = ChildRow.Table.Columns.Contains("IdBitacora") ? ChildRow["IdBitacora"] : DBNull.Value;
                            Row["Procesado"] = ChildRow.Table.Columns.Contains("Procesado") ? ChildRow["Procesado"] : DBNull.Value;
                            Row["Total"] = ChildRow.Table.Columns.Contains("Total") ? ChildRow["Total"] : DBNull.Value;
                            Row["TipoIncapacidad"] = ChildRow.Table.Columns.Contains("TipoIncapacidad") ? ChildRow["TipoIncapacidad"] : DBNull.Value;
                            Row["TipodeCambio"] = ChildRow.Table.Columns.Contains("TipodeCambio") ? ChildRow["TipodeCambio"] : DBNull.Value;
                            Row["Subtotal"] = ChildRow.Table.Columns.Contains("Subtotal") ? ChildRow["Subtotal"] : DBNull.Value;
                            Row["SalarioDiarioIntegrado"] = ChildRow.Table.Columns.Contains("SalarioDiarioIntegrado") ? ChildRow["SalarioDiarioIntegrado"] : DBNull.Value;
                            Row["SalarioBaseCotApor"] = ChildRow.Table.Columns.Contains("SalarioBaseCotApor") ? ChildRow["SalarioBaseCotApor"] : DBNull.Value;
                            Row["NumDiasPagados"] = ChildRow.Table.Columns.Contains("NumDiasPagados") ? ChildRow["NumDiasPagados"] : DBNull.Value;
                            Row["IVAImporte"] = ChildRow.Table.Columns.Contains("IVAImporte") ? ChildRow["IVAImporte"] : DBNull.Value;
                            Row["ImportePagadoHorasExtra"] = ChildRow.Table.Columns.Contains("ImportePagadoHorasExtra") ? ChildRow["ImportePagadoHorasExtra"] : DBNull.Value;
                            Row["ImporteGravado"] = ChildRow.Table.Columns.Contains("ImporteGravado") ? ChildRow["ImporteGravado"] : DBNull.Value;
                            Row["ImporteExento"] = ChildRow.Table.Columns.Contains("ImporteExento") ? ChildRow["ImporteExento"] : DBNull.Value;
                            Row["HorasExtra"] = ChildRow.Table.Columns.Contains("HorasExtra") ? ChildRow["HorasExtra"] : DBNull.Value;
                            Row["DiasIncapacidad"] = ChildRow.Table.Columns.Contains("DiasIncapacidad") ? ChildRow["DiasIncapacidad"] : DBNull.Value;
                            Row["DiasHorasExtra"] = ChildRow.Table.Columns.Contains("DiasHorasExtra") ? ChildRow["DiasHorasExtra"] : DBNull.Value;
                            Row["DescuentoIncapacidad"] = ChildRow.Table.Columns.Contains("DescuentoIncapacidad") ? ChildRow["DescuentoIncapacidad"] : DBNull.Value;
                            Row["MontoRecursoPropio"] = ChildRow.Table.Columns.Contains("MontoRecursoPropio") ? ChildRow["MontoRecursoPropio"] : DBNull.Value;
                            Row["SubPorcentajeTiempo"] = ChildRow.Table.Columns.Contains("SubPorcentajeTiempo") ? ChildRow["SubPorcentajeTiempo"] : DBNull.Value;
                            Row["AccionValorMercado"] = ChildRow.Table.Columns.Contains("AccionValorMercado") ? ChildRow["AccionValorMercado"] : DBNull.Value;
                            Row["AccionPrecioAlOtorgarse"] = ChildRow.Table.Columns.Contains("AccionPrecioAlOtorgarse") ? ChildRow["AccionPrecioAlOtorgarse"] : DBNull.Value;

                            // The retirement, separation, other-payment, compensation and
                            // deduction groups below are copied by the same present-or-DBNull
                            // rule.
                            Row["JubTotalPagado"] = ChildRow.Table.Columns.Contains("JubTotalPagado") ? ChildRow["JubTotalPagado"] : DBNull.Value;
                            Row["JubTotalParcialidad"] = ChildRow.Table.Columns.Contains("JubTotalParcialidad") ? ChildRow["JubTotalParcialidad"] : DBNull.Value;
                            Row["JubMontoDiario"] = ChildRow.Table.Columns.Contains("JubMontoDiario") ? ChildRow["JubMontoDiario"] : DBNull.Value;
                            Row["JubIngresoAcumulable"] = ChildRow.Table.Columns.Contains("JubIngresoAcumulable") ? ChildRow["JubIngresoAcumulable"] : DBNull.Value;
                            Row["JubIngresoNoAcumulable"] = ChildRow.Table.Columns.Contains("JubIngresoNoAcumulable") ? ChildRow["JubIngresoNoAcumulable"] : DBNull.Value;

                            Row["SepTotalPagado"] = ChildRow.Table.Columns.Contains("SepTotalPagado") ? ChildRow["SepTotalPagado"] : DBNull.Value;
                            Row["SepNumAniosServicio"] = ChildRow.Table.Columns.Contains("SepNumAniosServicio") ? ChildRow["SepNumAniosServicio"] : DBNull.Value;
                            Row["SepUltimoSueldoMensOrd"] = ChildRow.Table.Columns.Contains("SepUltimoSueldoMensOrd") ? ChildRow["SepUltimoSueldoMensOrd"] : DBNull.Value;
                            Row["SepIngresoAcumulable"] = ChildRow.Table.Columns.Contains("SepIngresoAcumulable") ? ChildRow["SepIngresoAcumulable"] : DBNull.Value;
                            Row["SepIngresoNoAcumulable"] = ChildRow.Table.Columns.Contains("SepIngresoNoAcumulable") ? ChildRow["SepIngresoNoAcumulable"] : DBNull.Value;

                            Row["OtroPagoImporte"] = ChildRow.Table.Columns.Contains("OtroPagoImporte") ? ChildRow["OtroPagoImporte"] : DBNull.Value;
                            Row["OtroPagoSubsidioCausado"] = ChildRow.Table.Columns.Contains("OtroPagoSubsidioCausado") ? ChildRow["OtroPagoSubsidioCausado"] : DBNull.Value;
                            Row["CompensacionSaldoAFavor"] = ChildRow.Table.Columns.Contains("CompensacionSaldoAFavor") ? ChildRow["CompensacionSaldoAFavor"] : DBNull.Value;
                            Row["CompensacionAnio"] = ChildRow.Table.Columns.Contains("CompensacionAnio") ? ChildRow["CompensacionAnio"] : DBNull.Value;
                            Row["CompensacionRemanenteSalFav"] = ChildRow.Table.Columns.Contains("CompensacionRemanenteSalFav") ? ChildRow["CompensacionRemanenteSalFav"] : DBNull.Value;

                            Row["DeduccionImporte"] = ChildRow.Table.Columns.Contains("DeduccionImporte") ? ChildRow["DeduccionImporte"] : DBNull.Value;
                            Row["ImporteMonetario"] = ChildRow.Table.Columns.Contains("ImporteMonetario") ? ChildRow["ImporteMonetario"] : DBNull.Value;

                            // Row.Table is gRecibos, so adding the row raises the count that the
                            // next NUM_DOC is built from. These rows are not accepted here and
                            // stay in the Added state.
                            Row.Table.Rows.Add(Row);
                        }
                        // Incrementing only after all of a table's rows are written keeps each
                        // table's suffix and new-document choice fixed while its rows are copied.
                        cont2++;
                    }
                }
            }
            catch (Exception ex)
            {
                // Any failure, such as a missing gMaestra column or an unparsable date, surfaces
                // as a plain Exception with the original message only; the original type and stack
                // trace are not kept.
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Builds a 3.2-shaped comprobante from a 3.3 one, carrying over parties, totals, payment
        /// fields, conceptos and the complement so the payroll book readers can work on it. Any
        /// null part it touches, such as Emisor or Complemento, throws and is rethrown with the
        /// prefix below.
        /// </summary>
        public LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante LoadComprobanteNomina33to32(LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.Comprobante Comprobante33)
        {
            try
            {
                LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante Comprobante = new LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante();
                Comprobante.Complemento = new LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteComplemento();
                // The complement nodes are assigned as is, with no copy made here; the payroll
                // data the readers look for lives in this list.
                Comprobante.Complemento.Any = Comprobante33.Complemento.Any;
                Comprobante.Emisor = new LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteEmisor();
                Comprobante.Emisor.rfc = Comprobante33.Emisor.Rfc;
                Comprobante.Emisor.nombre = Comprobante33.Emisor.Nombre;
                Comprobante.Receptor = new LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteReceptor();
                Comprobante.Receptor.rfc = Comprobante33.Receptor.Rfc;
                Comprobante.Receptor.nombre = Comprobante33.Receptor.Nombre;
                Comprobante.Receptor.Domicilio = new LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.t_Ubicacion();
                // Every address field is set to an empty string instead of left null, so code that
                // reads the receptor address gets empty text.
                Comprobante.Receptor.Domicilio.calle = "";
                Comprobante.Receptor.Domicilio.noExterior = "";
                Comprobante.Receptor.Domicilio.noInterior = "";
                Comprobante.Receptor.Domicilio.referencia = "";
                Comprobante.Receptor.Domicilio.colonia = "";
                Comprobante.Receptor.Domicilio.localidad = "";
                Comprobante.Receptor.Domicilio.municipio = "";
                Comprobante.Receptor.Domicilio.estado = "";
                Comprobante.Receptor.Domicilio.pais = "";
                Comprobante.Receptor.Domicilio.codigoPostal = "";
                Comprobante.serie = Comprobante33.Serie;
                Comprobante.folio = Comprobante33.Folio;
                Comprobante.Moneda = Comprobante33.Moneda;
                // The exchange rate is kept as text in the 3.2 shape, so its form comes from
                // ToString on the source value.
                Comprobante.TipoCambio = Comprobante33.TipoCambio.ToString();
                Comprobante.metodoDePago = Comprobante33.MetodoPago;
                Comprobante.condicionesDePago = Comprobante33.CondicionesDePago;
                Comprobante.formaDePago = Comprobante33.FormaPago;
                // Subtotal and total are copied across unchanged and later feed the Subtotal,
                // Total and Descuento values of the master rows.
                Comprobante.subTotal = Comprobante33.SubTotal;
                Comprobante.total = Comprobante33.Total;
                Comprobante.Conceptos = new List<LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteConcepto>();
                // Each 3.3 concepto maps one to one in the same order, with the unit taken from
                // ClaveUnidad.
                foreach (LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.ComprobanteConcepto Concepto in Comprobante33.Conceptos)
                {
                    LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteConcepto Concepto32 = new LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteConcepto();
                    Concepto32.cantidad = Concepto.Cantidad;
                    Concepto32.descripcion = Concepto.Descripcion;
                    Concepto32.importe = Concepto.Importe;
                    Concepto32.noIdentificacion = Concepto.NoIdentificacion;
                    Concepto32.unidad = Concepto.ClaveUnidad;
                    Concepto32.valorUnitario = Concepto.ValorUnitario;
                    Comprobante.Conceptos.Add(Concepto32);
                }
                // Indexing the first concepto requires at least one; an empty list throws here and
                // surfaces through the catch with the LoadComprobanteNomina prefix.
                Comprobante.Conceptos[0].descripcion = Comprobante33.Conceptos[0].Descripcion;

                return Comprobante;
            }
            catch (Exception ex)
            {
                // The prefix is the same in both converters, so the message alone does not tell
                // whether the 3.3 or the 4.0 conversion failed.
                throw new Exception("LoadComprobanteNomina: " + ex.Message);
            }
        }

        /// <summary>
        /// Builds a 3.2-shaped comprobante from a 4.0 one field for field, like the 3.3 converter.
        /// The differences are that the complement is copied into a new list and the payment method
        /// and form are turned into text with ToString.
        /// </summary>
        public LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante LoadComprobanteNomina40to32(CFDlibSerializer.Entities.Cfd40.Comprobante Comprobante40)
        {
            try
            {
                LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante Comprobante = new LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante();
                Comprobante.Complemento = new LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteComplemento();
                // ToList builds a new list holding the same complement elements; a null
                // Complemento or Any throws before this.
                Comprobante.Complemento.Any = Comprobante40.Complemento.Any.ToList();
                Comprobante.Emisor = new LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteEmisor();
                Comprobante.Emisor.rfc = Comprobante40.Emisor.Rfc;
                Comprobante.Emisor.nombre = Comprobante40.Emisor.Nombre;
                Comprobante.Receptor = new LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteReceptor();
                Comprobante.Receptor.rfc = Comprobante40.Receptor.Rfc;
                Comprobante.Receptor.nombre = Comprobante40.Receptor.Nombre;
                Comprobante.Receptor.Domicilio = new LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.t_Ubicacion();
                Comprobante.Receptor.Domicilio.calle = "";
                Comprobante.Receptor.Domicilio.noExterior = "";
                Comprobante.Receptor.Domicilio.noInterior = "";
                Comprobante.Receptor.Domicilio.referencia = "";
                Comprobante.Receptor.Domicilio.colonia = "";
                Comprobante.Receptor.Domicilio.localidad = "";
                Comprobante.Receptor.Domicilio.municipio = "";
                Comprobante.Receptor.Domicilio.estado = "";
                Comprobante.Receptor.Domicilio.pais = "";
                Comprobante.Receptor.Domicilio.codigoPostal = "";
                Comprobante.serie = Comprobante40.Serie;
                Comprobante.folio = Comprobante40.Folio;
                Comprobante.Moneda = Comprobante40.Moneda;
                Comprobante.TipoCambio = Comprobante40.TipoCambio.ToString();
                // MetodoPago and FormaPago go through ToString, so the 3.2 fields hold whatever
                // text those values produce.
                Comprobante.metodoDePago = Comprobante40.MetodoPago.ToString();
                Comprobante.condicionesDePago = Comprobante40.CondicionesDePago;
                Comprobante.formaDePago = Comprobante40.FormaPago.ToString();
                Comprobante.subTotal = Comprobante40.SubTotal;
                Comprobante.total = Comprobante40.Total;
                Comprobante.Conceptos = new List<LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteConcepto>();
                foreach (CFDlibSerializer.Entities.Cfd40.ComprobanteConcepto Concepto in Comprobante40.Conceptos)
                {
                    LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteConcepto Concepto32 = new LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteConcepto();
                    Concepto32.cantidad = Concepto.Cantidad;
                    Concepto32.descripcion = Concepto.Descripcion;
                    Concepto32.importe = Concepto.Importe;
                    Concepto32.noIdentificacion = Concepto.NoIdentificacion;
                    Concepto32.unidad = Concepto.ClaveUnidad;
                    Concepto32.valorUnitario = Concepto.ValorUnitario;
                    Comprobante.Conceptos.Add(Concepto32);
                }
                // As in the 3.3 converter, this needs at least one concepto, and an empty list
                // throws into the catch below.
                Comprobante.Conceptos[0].descripcion = Comprobante40.Conceptos[0].Descripcion;

                return Comprobante;
            }
            catch (Exception ex)
            {
                // Errors carry the same "LoadComprobanteNomina: " prefix as the 3.3 converter, and
                // the caller's catch then rethrows the message again without the original type.
                throw new Exception("LoadComprobanteNomina: " + ex.Message);
            }
        }
    }

}
