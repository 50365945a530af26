/*
 * Loads payroll receipts into the shared `data` DataSet for one master entry whose origin is
 * payroll. The entry's comprobante of version 3.2, 3.3 or 4.0 is first brought to the 3.2 shape,
 * and the payroll tables are then built by the version 1.2 or 1.1 helper. Each payroll either
 * updates the existing master and header rows or creates a new document, and every source row
 * becomes one gRecibos row. The two converters copy issuer, receiver, series, currency, payment,
 * amount and concept data from the 3.3 and 4.0 objects into a fresh 3.2 object. Master and header
 * rows are found by 1-based ids, so gMaestra and gComprobanteENC must already hold those rows when
 * the loader runs.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Xml;
using CFDlibSerializer.Entities.Cfd32;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion
{
    public partial class CLS_LoaderDataSet
    {
        /// <summary>
        /// Returns the date unchanged only when it lies strictly inside the DateTime range. A value
        /// equal to DateTime.MinValue, which is also default(DateTime), or to DateTime.MaxValue is
        /// replaced by DateTime.Now, so the result for an unset date depends on the clock at the
        /// moment of the call.
        /// </summary>
        public DateTime ValidDate(DateTime date)
        {
            if (!(date <= DateTime.MinValue) && !(date >= DateTime.MaxValue))
                return date;
            return DateTime.Now;
        }
        /// <summary>
        /// IdMaestra and IdComprobante are 1-based positions in gMaestra and gComprobanteENC, which
        /// is why every lookup subtracts one. Ds is the dataset read from the receipt, and only the
        /// first Version value of its Nomina table is consulted. Only the comprobante that matches
        /// the master row's Version is read, so the other two arguments are never touched on that
        /// path.
        /// </summary>
        private void Load_gRecibos_32_33_40(string XMLFile, CFDlibSerializer.Entities.Cfd32.Comprobante Comprobante32,
                                 CFDlibSerializer.Entities.Cfd33.Comprobante Comprobante33,
                                 CFDlibSerializer.Entities.Cfd40.Comprobante Comprobante40
                                 , int IdMaestra, int IdComprobante, DataSet Ds)
        {
            try
            {
                // Starts as an empty 3.2 object. If the master Version is none of 3.2, 3.3 or 4.0,
                // it stays empty and is still handed to the payroll helpers below.
                CFDlibSerializer.Entities.Cfd32.Comprobante Comprobante = new CFDlibSerializer.Entities.Cfd32.Comprobante();
                string version = "";
                // A master row with any other origin leaves every table untouched. The string
                // comparison is ordinal, so the accented text must match exactly.
                if (data.Tables["gMaestra"].Rows[IdMaestra - 1]["Origen"].ToString() == "Recibos de Nómina")
                {
                    if (data.Tables["gMaestra"].Rows[IdMaestra - 1]["Version"].ToString() == "3.2")
                        Comprobante = Comprobante32;
                    if (data.Tables["gMaestra"].Rows[IdMaestra - 1]["Version"].ToString() == "3.3")
                        Comprobante = LoadComprobanteNomina33to32(Comprobante33);
                    if (data.Tables["gMaestra"].Rows[IdMaestra - 1]["Version"].ToString() == "4.0")
                        Comprobante = LoadComprobanteNomina40to32(Comprobante40);
                }
                else
                    return;
                // These are working copies passed by ref to InsertGenericDOC. Receipt rows of each
                // later payroll are written with whatever ids that call leaves here. IdMaestra and
                // IdComprobante keep pointing at the original master and header rows for every
                // pass.
                int IdOperation = IdMaestra;
                int IdComprobanteOperation = IdComprobante;
                // The list stays empty when Ds is null, has no Nomina table, has no Nomina rows or
                // has no Version column. The loop below then does nothing, and the method ends
                // without error and without adding receipt rows.
                List<DataTable> data_table_c = new List<DataTable>();
                if (Ds != null && Ds.Tables.Contains("Nomina") && Ds.Tables["Nomina"].Rows.Count > 0 && Ds.Tables["Nomina"].Columns.Contains("Version"))
                {
                    // Only the first Nomina row decides the version. Any other value, including an
                    // empty one, takes the 1.1 path, and that path is not given the XML file path.
                    if (Ds.Tables["Nomina"].Rows[0]["Version"].ToString() == "1.2")
                    {
                        version = "1.2";
                        // The loop below treats each returned table as one payroll. That table's
                        // first row supplies the header values, and every one of its rows becomes
                        // a gRecibos row.
                        data_table_c = GetNomina12BookDataSet_List(XMLFile, Comprobante, data.Tables["gMaestra"].Rows[IdMaestra - 1]["UUID"].ToString());
                    }
                    else {
                        version = "1.1";
                        data_table_c = GetNominaBookDataSet_List(Comprobante, data.Tables["gMaestra"].Rows[IdMaestra - 1]["UUID"].ToString());
                    }
                }
                if (data_table_c.Count > 0)
                {
                    // cont counts payrolls from 0 and drives the key rewrite for later payrolls;
                    // cont_1 counts them from 1. Both advance once per payroll.
                    var cont = 0;
                    var cont_1 = 1;

                    foreach (var data_tables in data_table_c)
                    {
                        // Both rows are fetched again on each pass, but they always refer to the
                        // same master and header positions.
                        DataRow dtRow = data.Tables["gMaestra"].Rows[IdMaestra - 1];
                        DataRow dtE = data.Tables["gComprobanteENC"].Rows[IdComprobante - 1];

                        // The header fields are read by name from row 0. Each payroll table must
                        // therefore have at least one row and these columns, unlike the per-row
                        // copy below, which checks every column before reading it.
                        var clave = data_tables.Rows[0]["ClaveNomina"] != DBNull.Value ? data_tables.Rows[0]["ClaveNomina"].ToString() : string.Empty;
                        var tipo_nomina = data_tables.Rows[0]["TipoNomina"] != DBNull.Value ? data_tables.Rows[0]["TipoNomina"].ToString() : string.Empty;

                        // The first payroll keeps its key as read. Later payrolls append their
                        // 0-based counter after the dash-free master UUID inside the key. For
                        // example, with UUID "AB-CD" and key "N_ABCD", the second payroll gets
                        // "N_ABCD1" and the third "N_ABCD2". A key that does not contain the UUID
                        // is left unchanged.
                        if (cont > 0)
                            clave = clave.Replace(data.Tables["gMaestra"].Rows[IdMaestra - 1]["UUID"].ToString().Replace("-", ""), string.Format("{0}{1}", data.Tables["gMaestra"].Rows[IdMaestra - 1]["UUID"].ToString().Replace("-", ""), cont.ToString()));
                        // The hour pattern "H" uses a 24-hour clock without a leading zero. A
                        // missing value becomes an empty string rather than a date.
                        var fecha_pago = data_tables.Rows[0]["FechaPago"] != DBNull.Value ? Convert.ToDateTime(data_tables.Rows[0]["FechaPago"]).ToString("yyyy-MM-dd H:mm:ss") : string.Empty;

                        var periodicidad_pago = data_tables.Rows[0]["PeriodicidadPago"] != DBNull.Value ? data_tables.Rows[0]["PeriodicidadPago"].ToString() : string.Empty;

                        var total = data_tables.Rows[0]["Total"] != DBNull.Value ? Convert.ToDouble(data_tables.Rows[0]["Total"].ToString()) : 0;
                        var sub_total = data_tables.Rows[0]["Subtotal"] != DBNull.Value ? Convert.ToDouble(data_tables.Rows[0]["Subtotal"].ToString()) : 0;
                        // The discount is derived rather than read from the source. For example,
                        // Subtotal 1000 and Total 850 give 150. It turns negative if the total
                        // exceeds the subtotal.
                        var descuento = sub_total - total;

                        // The first payroll overwrites fields of the existing master and header
                        // rows. AcceptChanges applies to the whole table, so it also commits any
                        // other pending edits in gMaestra or gComprobanteENC, leaving those rows
                        // Unchanged.
                        if (cont_1 == 1)
                        {
                            dtRow["Subtotal"] = sub_total;
                            dtRow["Total"] = total;
                            dtRow["Descuento"] = descuento;
                            dtRow["ClaveNomina"] = clave;
                            dtRow["TipoNomina"] = tipo_nomina;
                            dtRow["PeriodicidadPago"] = periodicidad_pago;
                            dtRow["FechaPago"] = fecha_pago;
                            data.Tables["gMaestra"].AcceptChanges();
                            dtE["Subtotal"] = sub_total;
                            dtE["Total"] = total;
                            data.Tables["gComprobanteENC"].AcceptChanges();
                        }
                        else {
                            // Later payrolls get a derived UUID made of the master UUID, a dash
                            // and the payroll ordinal. For example, "AB-CD-1" is produced for the
                            // second payroll and "AB-CD-2" for the third.
                            var UUIDNominaTemp = string.Format("{0}-{1}", dtRow["UUID"].ToString(), (cont_1 - 1));
                            // Creates the separate document for this payroll from the master UUID,
                            // the derived UUID, the totals, the rewritten key and the type. The
                            // ref ids this call may update are then used by the receipt rows that
                            // follow.
                            InsertGenericDOC(ref IdOperation, ref IdComprobanteOperation, dtRow["UUID"].ToString(), UUIDNominaTemp, true, sub_total, total, descuento, clave, tipo_nomina, false, DateTime.MinValue, 0, "", periodicidad_pago, fecha_pago);
                        }
                        foreach (DataRow dtColNomina in data_tables.Rows)
                        {
                            // NUM_DOC is the row count plus one, taken before this row is added.
                            // Numbers therefore run 1, 2, 3 across all payrolls in gRecibos, as
                            // long as rows are only appended.
                            var cont_r = data.Tables["gRecibos"].Rows.Count;
                            DataRow row_NOM = data.Tables["gRecibos"].NewRow();
                            row_NOM["NUM_DOC"] = cont_r + 1;
                            // Every receipt row is stamped with the load time, as formatted text,
                            // and with the current user's initials.
                            row_NOM["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                            row_NOM["USUARIO"] = PROCNASA.GLOBAL.gUsuario.Iniciales;
                            row_NOM["NUMDOCPADRE"] = 0;
                            row_NOM["BLQPADRE"] = 0;
                            row_NOM["CONT_ENC"] = 1;
                            // The key and ComprobanteId come from this payroll's possibly
                            // rewritten key and current operation id. Each receipt row is
                            // therefore linked to its payroll's document rather than to a column
                            // of the source table.
                            row_NOM["ClaveNomina"] = clave;
                            row_NOM["ComprobanteId"] = IdComprobanteOperation;
                            // Every remaining field is copied only when the source table has that
                            // column, and is set to DBNull otherwise. This lets the 1.1 and 1.2
                            // tables differ in schema, but gRecibos itself must define every
                            // target column named here.
                            row_NOM["TipoNomina"] = dtColNomina.Table.Columns.Contains("TipoNomina") ? dtColNomina["TipoNomina"] : DBNull.Value;
                            row_NOM["EmisorCurp"] = dtColNomina.Table.Columns.Contains("EmisorCurp") ? dtColNomina["EmisorCurp"] : DBNull.Value;
                            row_NOM["Sindicalizado"] = dtColNomina.Table.Columns.Contains("Sindicalizado") ? dtColNomina["Sindicalizado"] : DBNull.Value;
                            row_NOM["ClaveEntFed"] = dtColNomina.Table.Columns.Contains("ClaveEntFed") ? dtColNomina["ClaveEntFed"] : DBNull.Value;
                            row_NOM["SubRFCLabora"] = dtColNomina.Table.Columns.Contains("SubRFCLabora") ? dtColNomina["SubRFCLabora"] : DBNull.Value;
                            row_NOM["TipoOtroPago"] = dtColNomina.Table.Columns.Contains("TipoOtroPago") ? dtColNomina["TipoOtroPago"] : DBNull.Value;
                            row_NOM["OtroPagoClave"] = dtColNomina.Table.Columns.Contains("OtroPagoClave") ? dtColNomina["OtroPagoClave"] : DBNull.Value;
                            row_NOM["Version"] = dtColNomina.Table.Columns.Contains("Version") ? dtColNomina["Version"] : DBNull.Value;
                            row_NOM["Series_Folios"] = dtColNomina.Table.Columns.Contains("Series_Folios") ? dtColNomina["Series_Folios"] : DBNull.Value;
                            row_NOM["ConceptoPago"] = dtColNomina.Table.Columns.Contains("ConceptoPago") ? dtColNomina["ConceptoPago"] : DBNull.Value;
                            row_NOM["FormaPago"] = dtColNomina.Table.Columns.Contains("FormaPago") ? dtColNomina["FormaPago"] : DBNull.Value;
                            row_NOM["CondicionesDePago"] = dtColNomina.Table.Columns.Contains("CondicionesDePago") ? dtColNomina["CondicionesDePago"] : DBNull.Value;
                            row_NOM["MetodoPago"] = dtColNomina.Table.Columns.Contains("MetodoPago") ? dtColNomina["MetodoPago"] : DBNull.Value;
                            row_NOM["ErrorMessage"] = dtColNomina.Table.Columns.Contains("ErrorMessage") ? dtColNomina["ErrorMessage"] : DBNull.Value;
                            row_NOM["NoInterior"] = dtColNomina.Table.Columns.Contains("NoInterior") ? dtColNomina["NoInterior"] : DBNull.Value;
                            row_NOM["IdOperation"] = IdOperation;
                            row_NOM["Folio"] = dtColNomina.Table.Columns.Contains("Folio") ? dtColNomina["Folio"] : DBNull.Value;
                            row_NOM["TipoRegimen"] = dtColNomina.Table.Columns.Contains("TipoRegimen") ? dtColNomina["TipoRegimen"] : DBNull.Value;
                            row_NOM["TipoPercepcion_Deduccion"] = dtColNomina.Table.Columns.Contains("TipoPercepcion_Deduccion") ? dtColNomina["TipoPercepcion_Deduccion"] : DBNull.Value;
                            row_NOM["TipoMovimiento"] = dtColNomina.Table.Columns.Contains("TipoMovimiento") ? dtColNomina["TipoMovimiento"] : DBNull.Value;
                            row_NOM["TipoJornada"] = dtColNomina.Table.Columns.Contains("TipoJornada") ? dtColNomina["TipoJornada"] : DBNull.Value;
                            row_NOM["TipoHorasExtra"] = dtColNomina.Table.Columns.Contains("TipoHorasExtra") ? dtColNomina["TipoHorasExtra"] : DBNull.Value;
                            row_NOM["TipoContrato"] = dtColNomina.Table.Columns.Contains("TipoContrato") ? dtColNomina["TipoContrato"] : DBNull.Value;
                            row_NOM["Sucursal"] = dtColNomina.Table.Columns.Contains("Sucursal") ? dtColNomina["Sucursal"] : DBNull.Value;
                            row_NOM["Serie"] = dtColNomina.Table.Columns.Contains("Serie") ? dtColNomina["Serie"] : DBNull.Value;
                            row_NOM["RiesgoPuesto"] = dtColNomina.Table.Columns.Contains("RiesgoPuesto") ? dtColNomina["RiesgoPuesto"] : DBNull.Value;
                            row_NOM["RFC"] = dtColNomina.Table.Columns.Contains("RFC") ? dtColNomina["RFC"] : DBNull.Value;
                            row_NOM["RegistroPatronal"] = dtColNomina.Table.Columns.Contains("RegistroPatronal") ? dtColNomina["RegistroPatronal"] : DBNull.Value;
                            row_NOM["RfcPatronOrigen"] = dtColNomina.Table.Columns.Contains("RfcPatronOrigen") ? dtColNomina["RfcPatronOrigen"] : DBNull.Value;
                            row_NOM["Referencia"] = dtColNomina.Table.Columns.Contains("Referencia") ? dtColNomina["Referencia"] : DBNull.Value;
                            row_NOM["RazonSocial"] = dtColNomina.Table.Columns.Contains("RazonSocial") ? dtColNomina["RazonSocial"] : DBNull.Value;
                            row_NOM["Puesto"] = dtColNomina.Table.Columns.Contains("Puesto") ? dtColNomina["Puesto"] : DBNull.Value;
                            row_NOM["PeriodicidadPago"] = dtColNomina.Table.Columns.Contains("PeriodicidadPago") ? dtColNomina["PeriodicidadPago"] : DBNull.Value;
                            row_NOM["Pais"] = dtColNomina.Table.Columns.Contains("Pais") ? dtColNomina["Pais"] : DBNull.Value;
                            row_NOM["NumSeguridadSocial"] = dtColNomina.Table.Columns.Contains("NumSeguridadSocial") ? dtColNomina["NumSeguridadSocial"] : DBNull.Value;
                            row_NOM["NumEmpleado"] = dtColNomina.Table.Columns.Contains("NumEmpleado") ? dtColNomina["NumEmpleado"] : DBNull.Value;
                            row_NOM["NoExterior"] = dtColNomina.Table.Columns.Contains("NoExterior") ? dtColNomina["NoExterior"] : DBNull.Value;
                            row_NOM["NoControl"] = dtColNomina.Table.Columns.Contains("NoControl") ? dtColNomina["NoControl"] : DBNull.Value;
                            row_NOM["Municipio"] = dtColNomina.Table.Columns.Contains("Municipio") ? dtColNomina["Municipio"] : DBNull.Value;
                            row_NOM["Moneda"] = dtColNomina.Table.Columns.Contains("Moneda") ? dtColNomina["Moneda"] : DBNull.Value;
                            row_NOM["Localidad"] = dtColNomina.Table.Columns.Contains("Localidad") ? dtColNomina["Localidad"] : DBNull.Value;
                            row_NOM["Estado"] = dtColNomina.Table.Columns.Contains("Estado") ? dtColNomina["Estado"] : DBNull.Value;
                            row_NOM["Email"] = dtColNomina.Table.Columns.Contains("Email") ? dtColNomina["Email"] : DBNull.Value;
                            row_NOM["Departamento"] = dtColNomina.Table.Columns.Contains("Departamento") ? dtColNomina["Departamento"] : DBNull.Value;
                            row_NOM["CURP"] = dtColNomina.Table.Columns.Contains("CURP") ? dtColNomina["CURP"] : DBNull.Value;
                            row_NOM["Concepto"] = dtColNomina.Table.Columns.Contains("Concepto") ? dtColNomina["Concepto"] : DBNull.Value;
                            row_NOM["Colonia"] = dtColNomina.Table.Columns.Contains("Colonia") ? dtColNomina["Colonia"] : DBNull.Value;
                            row_NOM["CodigoPostal"] = dtColNomina.Table.Columns.Contains("CodigoPostal") ? dtColNomina["CodigoPostal"] : DBNull.Value;
                            row_NOM["Clave"] = dtColNomina.Table.Columns.Contains("Clave") ? dtColNomina["Clave"] : DBNull.Value;
                            row_NOM["CLABE"] = dtColNomina.Table.Columns.Contains("CLABE") ? dtColNomina["CLABE"] : DBNull.Value;
                            row_NOM["Calle"] = dtColNomina.Table.Columns.Contains("Calle") ? dtColNomina["Calle"] : DBNull.Value;
                            row_NOM["Banco"] = dtColNomina.Table.Columns.Contains("Banco") ? dtColNomina["Banco"] : DBNull.Value;
                            row_NOM["CuentaBancaria"] = dtColNomina.Table.Columns.Contains("CuentaBancaria") ? dtColNomina["CuentaBancaria"] : DBNull.Value;
                            row_NOM["Antiguedad"] = dtColNomina.Table.Columns.Contains("Antiguedad") ? dtColNomina["Antiguedad"] : DBNull.Value;
                            row_NOM["OrigenRecurso"] = dtColNomina.Table.Columns.Contains("OrigenRecurso") ? dtColNomina["OrigenRecurso"] : DBNull.Value;
                            row_NOM["OtroPagoConcepto"] = dtColNomina.Table.Columns.Contains("OtroPagoConcepto") ? dtColNomina["OtroPagoConcepto"] : DBNull.Value;
                            // FechaPago is copied raw on each row, unlike the header value above,
                            // which is formatted to text.
                            row_NOM["FechaPago"] = dtColNomina.Table.Columns.Contains("FechaPago") ? dtColNomina["FechaPago"] : DBNull.Value;

                            row_NOM["FechaInicioRelLaboral"] = dtColNomina.Table.Columns.Contains("FechaInicioRelLaboral") ? dtColNomina["FechaInicioRelLaboral"] : DBNull.Value;
                            // The check runs on the value just copied, so a column that is missing
                            // or holds null stays DBNull and is not converted.
                            if (row_NOM["FechaInicioRelLaboral"] != DBNull.Value)
                            {
                                // The date is rewritten with the same text pattern used for the
                                // header FechaPago. Content that is not a date makes Convert
                                // throw, and that error leaves through the catch below.
                                row_NOM["FechaInicioRelLaboral"] = Convert.ToDateTime(dtColNomina["FechaInicioRelLaboral"]).ToString("yyyy-MM-dd H:mm:ss");
                            }

                            row_NOM["FechaInicialPago"] = dtColNomina.Table.Columns.Contains("FechaInicialPago") ? dtColNomina["FechaInicialPago"] : DBNull.Value;
                            row_NOM["FechaFinalPago"] = dtColNomina.Table.Columns.Contains("FechaFinalPago") ? dtColNomina["FechaFinalPago"] : DBNull.Value;
                            row_NOM["IsInGuardata"] = dtColNomina.Table.Columns.Contains("IsInGuardata") ? dtColNomina["IsInGuardata"] : DBNull.Value;
                            row_NOM["IsCanceled"] = dtColNomina.Table.Columns.Contains("IsCanceled") ? dtColNomina["IsCanceled"] : DBNull.Value;
                            row_NOM["IdBitacora"] = dtColNomina.Table.Columns.Contains("IdBitacora") ? dtColNomina["IdBitacora"] : DBNull.Value;
                            row_NOM["Procesado"] = dtColNomina.Table.Columns.Contains("Procesado") ? dtColNomina["Procesado"] : DBNull.Value;
                            row_NOM["Total"] = dtColNomina.Table.Columns.Contains("Total") ? dtColNomina["Total"] : DBNull.Value;
                            row_NOM["TipoIncapacidad"] = dtColNomina.Table.Columns.Contains("TipoIncapacidad") ? dtColNomina["TipoIncapacidad"] : DBNull.Value;
                            row_NOM["TipodeCambio"] = dtColNomina.Table.Columns.Contains("TipodeCambio") ? dtColNomina["TipodeCambio"] : DBNull.Value;
                            row_NOM["Subtotal"] = dtColNomina.Table.Columns.Contains("Subtotal") ? dtColNomina["Subtotal"] : DBNull.Value;
                            row_NOM["SalarioDiarioIntegrado"] = dtColNomina.Table.Columns.Contains("SalarioDiarioIntegrado") ? dtColNomina["SalarioDiarioIntegrado"] : DBNull.Value;
                            row_NOM["SalarioBaseCotApor"] = dtColNomina.Table.Columns.Contains("SalarioBaseCotApor") ? dtColNomina["SalarioBaseCotApor"] : DBNull.Value;
                            row_NOM["NumDiasPagados"] = dtColNomina.Table.Columns.Contains("NumDiasPagados") ? dtColNomina["NumDiasPagados"] : DBNull.Value;
                            row_NOM["IVAImporte"] = dtColNomina.Table.Columns.Contains("IVAImporte") ? dtColNomina["IVAImporte"] : DBNull.Value;
                            row_NOM["ImportePagadoHorasExtra"] = dtColNomina.Table.Columns.Contains("ImportePagadoHorasExtra") ? dtColNomina["ImportePagadoHorasExtra"] : DBNull.Value;
                            row_NOM["ImporteGravado"] = dtColNomina.Table.Columns.Contains("ImporteGravado") ? dtColNomina["ImporteGravado"] : DBNull.Value;
                            row_NOM["ImporteExento"] = dtColNomina.Table.Columns.Contains("ImporteExento") ? dtColNomina["ImporteExento"] : DBNull.Value;
                            row_NOM["HorasExtra"] = dtColNomina.Table.Columns.Contains("HorasExtra") ? dtColNomina["HorasExtra"] : DBNull.Value;
                            row_NOM["DiasIncapacidad"] = dtColNomina.Table.Columns.Contains("DiasIncapacidad") ? dtColNomina["DiasIncapacidad"] : DBNull.Value;
                            row_NOM["DiasHorasExtra"] = dtColNomina.Table.Columns.Contains("DiasHorasExtra") ? dtColNomina["DiasHorasExtra"] : DBNull.Value;
                            row_NOM["DescuentoIncapacidad"] = dtColNomina.Table.Columns.Contains("DescuentoIncapacidad") ? dtColNomina["DescuentoIncapacidad"] : DBNull.Value;
                            row_NOM["MontoRecursoPropio"] = dtColNomina.Table.Columns.Contains("MontoRecursoPropio") ? dtColNomina["MontoRecursoPropio"] : DBNull.Value;
                            row_NOM["SubPorcentajeTiempo"] = dtColNomina.Table.Columns.Contains("SubPorcentajeTiempo") ? dtColNomina["SubPorcentajeTiempo"] : DBNull.Value;
                            row_NOM["AccionValorMercado"] = dtColNomina.Table.Columns.Contains("AccionValorMercado") ? dtColNomina["AccionValorMercado"] : DBNull.Value;
                            row_NOM["AccionPrecioAlOtorgarse"] = dtColNomina.Table.Columns.Contains("AccionPrecioAlOtorgarse") ? dtColNomina["AccionPrecioAlOtorgarse"] : DBNull.Value;
                            row_NOM["JubTotalPagado"] = dtColNomina.Table.Columns.Contains("JubTotalPagado") ? dtColNomina["JubTotalPagado"] : DBNull.Value;
                            row_NOM["JubTotalParcialidad"] = dtColNomina.Table.Columns.Contains("JubTotalParcialidad") ? dtColNomina["JubTotalParcialidad"] : DBNull.Value;
                            row_NOM["JubMontoDiario"] = dtColNomina.Table.Columns.Contains("JubMontoDiario") ? dtColNomina["JubMontoDiario"] : DBNull.Value;
                            row_NOM["JubIngresoAcumulable"] = dtColNomina.Table.Columns.Contains("JubIngresoAcumulable") ? dtColNomina["JubIngresoAcumulable"] : DBNull.Value;
                            row_NOM["JubIngresoNoAcumulable"] = dtColNomina.Table.Columns.Contains("JubIngresoNoAcumulable") ? dtColNomina["JubIngresoNoAcumulable"] : DBNull.Value;
                            row_NOM["SepTotalPagado"] = dtColNomina.Table.Columns.Contains("SepTotalPagado") ? dtColNomina["SepTotalPagado"] : DBNull.Value;
                            row_NOM["SepNumAniosServicio"] = dtColNomina.Table.Columns.Contains("SepNumAniosServicio") ? dtColNomina["SepNumAniosServicio"] : DBNull.Value;
                            row_NOM["SepUltimoSueldoMensOrd"] = dtColNomina.Table.Columns.Contains("SepUltimoSueldoMensOrd") ? dtColNomina["SepUltimoSueldoMensOrd"] : DBNull.Value;

                            row_NOM["SepIngresoAcumulable"] = dtColNomina.Table.Columns.Contains("SepIngresoAcumulable") ? dtColNomina["SepIngresoAcumulable"] : DBNull.Value;
                            row_NOM["SepIngresoNoAcumulable"] = dtColNomina.Table.Columns.Contains("SepIngresoNoAcumulable") ? dtColNomina["SepIngresoNoAcumulable"] : DBNull.Value;
                            row_NOM["OtroPagoImporte"] = dtColNomina.Table.Columns.Contains("OtroPagoImporte") ? dtColNomina["OtroPagoImporte"] : DBNull.Value;
                            row_NOM["OtroPagoSubsidioCausado"] = dtColNomina.Table.Columns.Contains("OtroPagoSubsidioCausado") ? dtColNomina["OtroPagoSubsidioCausado"] : DBNull.Value;
                            row_NOM["CompensacionSaldoAFavor"] = dtColNomina.Table.Columns.Contains("CompensacionSaldoAFavor") ? dtColNomina["CompensacionSaldoAFavor"] : DBNull.Value;
                            row_NOM["CompensacionAnio"] = dtColNomina.Table.Columns.Contains("CompensacionAnio") ? dtColNomina["CompensacionAnio"] : DBNull.Value;
                            row_NOM["CompensacionRemanenteSalFav"] = dtColNomina.Table.Columns.Contains("CompensacionRemanenteSalFav") ? dtColNomina["CompensacionRemanenteSalFav"] : DBNull.Value;
                            row_NOM["DeduccionImporte"] = dtColNomina.Table.Columns.Contains("DeduccionImporte") ? dtColNomina["DeduccionImporte"] : DBNull.Value;
                            row_NOM["ImporteMonetario"] = dtColNomina.Table.Columns.Contains("ImporteMonetario") ? dtColNomina["ImporteMonetario"] : DBNull.Value;
                            
                            // Adding through row_NOM.Table is the same as adding to gRecibos.
                            // These rows are left in the Added state, unlike the master and header
                            // edits, which were accepted.
                            row_NOM.Table.Rows.Add(row_NOM);
                        }
                        // Both counters advance only after all rows of this payroll have been
                        // written, so the key suffix and the UUID ordinal stay aligned with the
                        // payroll position.
                        cont++;
                        cont_1++;
                    }
                }
            }
            catch (Exception Ex)
            {
                // The error is rewrapped with its message only. Callers receive a plain Exception,
                // and the original exception type and stack trace are not carried along.
                throw new Exception(Ex.Message);
            }
        }
        
        /// <summary>
        /// Builds a new 3.2 object from 3.3 data, copying only the fields the payroll load reads.
        /// The 3.3 Complemento, Emisor, Receptor and Conceptos must all be present, because each is
        /// dereferenced without a check.
        /// </summary>
        public CFDlibSerializer.Entities.Cfd32.Comprobante LoadComprobanteNomina33to32(CFDlibSerializer.Entities.Cfd33.Comprobante Comprobante33) {
            try {
                CFDlibSerializer.Entities.Cfd32.Comprobante Comprobante = new CFDlibSerializer.Entities.Cfd32.Comprobante();
                // The 3.3 complement list is assigned as is, not rebuilt, unlike the 4.0
                // converter.
                Comprobante.Complemento = new ComprobanteComplemento();
                Comprobante.Complemento.Any = Comprobante33.Complemento.Any;
                Comprobante.Emisor = new ComprobanteEmisor();
                Comprobante.Emisor.rfc = Comprobante33.Emisor.Rfc;
                Comprobante.Emisor.nombre = Comprobante33.Emisor.Nombre;
                Comprobante.Receptor = new ComprobanteReceptor();
                Comprobante.Receptor.rfc = Comprobante33.Receptor.Rfc;
                Comprobante.Receptor.nombre = Comprobante33.Receptor.Nombre;
                // The receiver address is not taken from the 3.3 document. Every address field is
                // set to an empty string, so readers of the 3.2 object find strings rather than
                // null.
                Comprobante.Receptor.Domicilio = new t_Ubicacion();
                Comprobante.Receptor.Domicilio.calle = "";
                Comprobante.Receptor.Domicilio.noExterior= "";
                Comprobante.Receptor.Domicilio.noInterior= "";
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
                // TipoCambio becomes text through ToString, so its format follows the source
                // value's type and the current culture.
                Comprobante.TipoCambio = Comprobante33.TipoCambio.ToString();
                Comprobante.metodoDePago = Comprobante33.MetodoPago;
                Comprobante.condicionesDePago = Comprobante33.CondicionesDePago;
                Comprobante.formaDePago = Comprobante33.FormaPago;
                Comprobante.subTotal = Comprobante33.SubTotal;
                Comprobante.total = Comprobante33.Total;
                Comprobante.Conceptos = new List<ComprobanteConcepto>();
                // Each 3.3 concept becomes one 3.2 concept in the same order. ClaveUnidad is
                // stored in the 3.2 unidad field.
                foreach (var item in Comprobante33.Conceptos) {
                    var cptoRow = new ComprobanteConcepto();
                    cptoRow.cantidad = item.Cantidad;
                    cptoRow.descripcion = item.Descripcion;
                    cptoRow.importe = item.Importe;
                    cptoRow.noIdentificacion = item.NoIdentificacion;
                    cptoRow.unidad = item.ClaveUnidad;
                    cptoRow.valorUnitario = item.ValorUnitario;
                    Comprobante.Conceptos.Add(cptoRow);
                }
                // Repeats the description already copied in the loop. The index requires at least
                // one concept, so an empty concept list throws here and the error surfaces through
                // the catch with the prefix.
                Comprobante.Conceptos[0].descripcion = Comprobante33.Conceptos[0].Descripcion;
                return Comprobante;
            } catch (Exception ex) {
                // Both converters use the same message prefix, so a failure message alone does not
                // tell whether the 3.3 or the 4.0 mapping failed.
                throw new Exception("LoadComprobanteNomina: " + ex.Message);
            }
        }



        /// <summary>
        /// Applies the same field mapping as the 3.3 converter to 4.0 data. It differs only in how
        /// the complement list is copied, in MetodoPago being turned into text, and in FormaPago
        /// being normalized.
        /// </summary>
        public CFDlibSerializer.Entities.Cfd32.Comprobante LoadComprobanteNomina40to32(CFDlibSerializer.Entities.Cfd40.Comprobante Comprobante40)
        {
            try
            {
                CFDlibSerializer.Entities.Cfd32.Comprobante Comprobante = new CFDlibSerializer.Entities.Cfd32.Comprobante();
                Comprobante.Complemento = new ComprobanteComplemento();
                // ToList builds a new list of XmlElement, so the 3.2 object does not share the 4.0
                // list object. The elements themselves are the same XmlElement references.
                Comprobante.Complemento.Any = Comprobante40.Complemento.Any.ToList<XmlElement>();
                Comprobante.Emisor = new ComprobanteEmisor();
                Comprobante.Emisor.rfc = Comprobante40.Emisor.Rfc;
                Comprobante.Emisor.nombre = Comprobante40.Emisor.Nombre;
                Comprobante.Receptor = new ComprobanteReceptor();
                Comprobante.Receptor.rfc = Comprobante40.Receptor.Rfc;
                Comprobante.Receptor.nombre = Comprobante40.Receptor.Nombre;
                Comprobante.Receptor.Domicilio = new t_Ubicacion();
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
                // MetodoPago is turned into text with ToString, so the 3.2 field holds whatever
                // textual form the 4.0 value produces.
                Comprobante.metodoDePago = Comprobante40.MetodoPago.ToString();
                Comprobante.condicionesDePago = Comprobante40.CondicionesDePago;
                // A null, empty or whitespace-only FormaPago is stored as string.Empty, so blank
                // values are never carried over as null or as spaces.
                Comprobante.formaDePago = string.IsNullOrWhiteSpace(Comprobante40.FormaPago) ? string.Empty: Comprobante40.FormaPago;
                Comprobante.subTotal = Comprobante40.SubTotal;
                Comprobante.total = Comprobante40.Total;
                Comprobante.Conceptos = new List<ComprobanteConcepto>();
                // Each 4.0 concept is mapped exactly as in the 3.3 converter, in the same order,
                // with ClaveUnidad stored in unidad.
                foreach (var item in Comprobante40.Conceptos)
                {
                    var cptoRow = new ComprobanteConcepto();
                    cptoRow.cantidad = item.Cantidad;
                    cptoRow.descripcion = item.Descripcion;
                    cptoRow.importe = item.Importe;
                    cptoRow.noIdentificacion = item.NoIdentificacion;
                    cptoRow.unidad = item.ClaveUnidad;
                    cptoRow.valorUnitario = item.ValorUnitario;
                    Comprobante.Conceptos.Add(cptoRow);
                }
                // As in the 3.3 converter, this needs at least one concept. An empty list throws
                // here and is rewrapped by the catch below with the shared prefix.
                Comprobante.Conceptos[0].descripcion = Comprobante40.Conceptos[0].Descripcion;
                return Comprobante;
            }
            catch (Exception ex)
            {
                throw new Exception("LoadComprobanteNomina: " + ex.Message);
            }
        }
    }
}
