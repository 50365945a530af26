/*
 * Loads payroll receipt data into the gRecibos table of the class's shared data set and updates
 * the matching gMaestra and gComprobanteENC rows. Load_gRecibos_32_33_40 settles on a 3.2-shaped
 * comprobante, converting a 3.3 or 4.0 one through LoadComprobanteNomina33to32 or
 * LoadComprobanteNomina40to32. It then has GetNomina12BookDataSet_List or
 * GetNominaBookDataSet_List split the receipt into a list of tables. The first table overwrites
 * the existing master and header rows, each later table adds a new document through
 * InsertGenericDOC, and every row of every table becomes one gRecibos row. ValidDate is
 * independent and swaps a boundary date for the current time.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data;
using System.Web;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SAT.Classes;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SAT.Complementos;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SAT.Complementos.Nomina;
using CFDlibSerializer.Entities.Cfd32;
using System.Security.Cryptography;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SAT.Complementos.Divisas;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SAT.Process;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SAT.Complementos.Comercio;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Exportacion;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Reportes;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SAT.Complementos.Ventavehiculos;
using LORVAVEX.EVRERA.GLOBAL;
using CrystalDecisions.CrystalReports.Engine;
using System.Windows.Forms;
using System.Drawing.Imaging;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion
{
    public partial class CLS_LoaderDataSet
    {
        /// <summary>
        /// Returns the date unchanged only when it lies strictly between DateTime.MinValue and
        /// DateTime.MaxValue, so either bound counts as invalid. An unset DateTime equals MinValue
        /// and comes back as DateTime.Now. That result depends on the local clock and differs on
        /// every call.
        /// </summary>
        public DateTime ValidDate(DateTime date)
            {
            if (date > DateTime.MinValue && date < DateTime.MaxValue)
                return date;
            return DateTime.Now;
            }
       
        /// <summary>
        /// Builds gRecibos rows for one master entry. IdMaestra and IdComprobante are 1-based and
        /// index gMaestra and gComprobanteENC at the value minus one. Zero, or a value past the row
        /// count, throws and is rewrapped by the catch. Ds is the data set parsed from XMLFile, and
        /// only the first Version value of its Nomina table is read here. Only the comprobante
        /// argument matching the master row's Version is used, and the other two are not touched.
        /// </summary>
        private void Load_gRecibos_32_33_40(string XMLFile, Comprobante Comprobante32, CFDlibSerializer.Entities.Cfd33.Comprobante Comprobante33, CFDlibSerializer.Entities.Cfd40.Comprobante Comprobante40, int IdMaestra, int IdComprobante, System.Data.DataSet Ds)
            {

            try
                {
                // Starts as an empty 3.2 object. If Version is none of 3.2, 3.3 or 4.0 it stays
                // empty and is still handed to the readers below.
                Comprobante Comprobante = new Comprobante();
                // Records which reader was chosen. It stays empty when Ds has no usable Nomina
                // table.
                string versionNomina1x = "";
                // If Origen is anything other than the exact string Recibos de Nómina, the method
                // returns at once and touches no rows. The three Version checks are separate ifs,
                // and at most one matches because the strings differ.
                if (data.Tables["gMaestra"].Rows[IdMaestra - 1]["Origen"].ToString() == "Recibos de Nómina")
                    {
                    if (data.Tables["gMaestra"].Rows[IdMaestra - 1]["Version"].ToString() == "3.2")
                        Comprobante = Comprobante32;

                    if (data.Tables["gMaestra"].Rows[IdMaestra - 1]["Version"].ToString() == "3.3")
                        Comprobante = LoadComprobanteNomina33to32(Comprobante33);
                    if (data.Tables["gMaestra"].Rows[IdMaestra - 1]["Version"].ToString() == "4.0")
                        Comprobante = LoadComprobanteNomina40to32(Comprobante40);
                    }
                else return;
                // These are copies that InsertGenericDOC can rewrite through ref. Rows from the
                // first table use the original ids, while rows from a later table use whatever
                // values that call leaves.
                int IdOperation = IdMaestra;
                int ComprobanteId = IdComprobante;

                #region VersionNomina1.1,1.2
                // Stays empty when Ds is null, lacks a Nomina table, has no rows or lacks a
                // Version column. In that case the count check below skips all work and the master
                // row keeps its previous values.
                System.Collections.Generic.List<System.Data.DataTable> Nominas = new System.Collections.Generic.List<System.Data.DataTable>();

                if (Ds != null && Ds.Tables.Contains("Nomina") &&
                    Ds.Tables["Nomina"].Rows.Count > 0 &&
                    Ds.Tables["Nomina"].Columns.Contains("Version"))
                {
                    // Only the exact string 1.2 selects the 1.2 reader, which also receives the
                    // XML path. Any other value, including an empty one, falls to the 1.1 reader.
                    // Both readers get the master row's uuid.
                    if (Ds.Tables["Nomina"].Rows[0]["Version"].ToString() == "1.2")
                    {
                        versionNomina1x = "1.2";
                        Nominas = GetNomina12BookDataSet_List(XMLFile, Comprobante, data.Tables["gMaestra"].Rows[IdMaestra - 1]["uuid"].ToString());
                    }
                    else
                    {
                        versionNomina1x = "1.1";
                        Nominas = GetNominaBookDataSet_List(Comprobante, data.Tables["gMaestra"].Rows[IdMaestra - 1]["uuid"].ToString());
                    }
                }

                #endregion VersionNomina1.1,1.2

                // Each DataTable in the list is one group of receipt lines, and its first row
                // carries the header values read below: key, type, dates and totals. Joins counts
                // the groups from 1 and decides whether the master row is overwritten or a new
                // document is inserted.
                if (Nominas.Count > 0)
                {
                    int Joins = 1;
                    foreach (System.Data.DataTable Nomina in Nominas)
                    {
                        // Fetched again on every pass, but always the same two rows, since
                        // IdMaestra and IdComprobante do not change inside the loop.
                        System.Data.DataRow masterrow = data.Tables["gMaestra"].Rows[IdMaestra - 1];
                        System.Data.DataRow encrow = data.Tables["gComprobanteENC"].Rows[IdComprobante - 1];

                        // A null or DBNull header cell becomes an empty string instead of
                        // throwing.
                        string claveNomina = Nomina.Rows[0]["ClaveNomina"] != null && Nomina.Rows[0]["ClaveNomina"] != DBNull.Value ? Nomina.Rows[0]["ClaveNomina"].ToString() : string.Empty;
                        string tipoNomina = Nomina.Rows[0]["TipoNomina"] != null && Nomina.Rows[0]["TipoNomina"] != DBNull.Value ? Nomina.Rows[0]["TipoNomina"].ToString() : string.Empty;

                        // For every table after the first, this rewrite appends Joins - 1 to the
                        // dash-free UUID found inside claveNomina.
                        if (Joins > 1)
                        {
                            claveNomina = claveNomina.Replace(data.Tables["gMaestra"].Rows[IdMaestra - 1]["uuid"].ToString().Replace("-", ""), string.Format("{0}{1}", data.Tables["gMaestra"].Rows[IdMaestra - 1]["uuid"].ToString().Replace("-", ""), (Joins - 1).ToString()));
                        }

                        // FechaPago is parsed by Convert.ToDateTime with the current culture and
                        // rewritten as yyyy-MM-dd H:mm:ss. The hour has no leading zero, so an
                        // hour of 9 prints as 9, not 09.
                        string string_FechaPago = Nomina.Rows[0]["FechaPago"] != null && Nomina.Rows[0]["FechaPago"] != DBNull.Value ? Convert.ToDateTime(Nomina.Rows[0]["FechaPago"]).ToString("yyyy-MM-dd H:mm:ss") : string.Empty;
                        string string_PeriodicidadPago = Nomina.Rows[0]["PeriodicidadPago"] != null && Nomina.Rows[0]["PeriodicidadPago"] != DBNull.Value ? Nomina.Rows[0]["PeriodicidadPago"].ToString() : string.Empty;
                        double Total = Nomina.Rows[0]["Total"] != null && Nomina.Rows[0]["Total"] != DBNull.Value ? Convert.ToDouble(Nomina.Rows[0]["Total"].ToString()) : 0;
                        double Subtotal = Nomina.Rows[0]["Subtotal"] != null && Nomina.Rows[0]["Subtotal"] != DBNull.Value ? Convert.ToDouble(Nomina.Rows[0]["Subtotal"].ToString()) : 0;
                        // Descuento is derived, not read: a Subtotal of 1000 with a Total of 850
                        // gives 150. If Total exceeds Subtotal the result is negative.
                        double Descuento = Subtotal - Total;

                        // The first group updates the existing master row in place. AcceptChanges
                        // then commits every pending change in the whole gMaestra table, not only
                        // this row, so nothing there shows as Modified in RowState afterwards.
                        if (Joins == 1)
                        {
                            masterrow["Subtotal"] = Subtotal;
                            masterrow["Total"] = Total;
                            masterrow["Descuento"] = Descuento;
                            masterrow["ClaveNomina"] = claveNomina;
                            masterrow["TipoNomina"] = tipoNomina;
                            masterrow["PeriodicidadPago"] = string_PeriodicidadPago;
                            masterrow["FechaPago"] = string_FechaPago;

                            data.Tables["gMaestra"].AcceptChanges();

                            // Only Subtotal and Total are mirrored into the header row. Descuento
                            // and the payroll keys and dates go only to the master row.
                            encrow["Subtotal"] = Subtotal;
                            encrow["Total"] = Total;
                            data.Tables["gComprobanteENC"].AcceptChanges();
                        }
                        else
                        {
                            // Each later group becomes a separate document. With master UUID ABC
                            // and Joins equal to 3, the new UUID is ABC-2, matching the numeric
                            // suffix added to claveNomina above. InsertGenericDOC receives the
                            // parent UUID, the new UUID and this group's totals, and its remaining
                            // arguments are fixed: false, DateTime.MinValue, zero and an empty
                            // string.
                            string UUID = string.Format("{0}-{1}", masterrow["UUID"].ToString(), Joins - 1);
                            InsertGenericDOC(ref IdOperation, ref ComprobanteId, masterrow["UUID"].ToString(), UUID, true, Subtotal, Total, Descuento,
                            claveNomina, tipoNomina, false, DateTime.MinValue, decimal.Zero, string.Empty, string_PeriodicidadPago, string_FechaPago);
                        }

                        // Every row of the group, header row included, becomes one gRecibos row.
                        // All of them share the group's adjusted claveNomina, while TipoNomina and
                        // the other fields come from each row.
                        foreach (System.Data.DataRow NominaBook in Nomina.Rows)
                        {
                            // NUM_DOC is the current row count plus one, so a table already
                            // holding 4 rows gives the new row 5. The numbering stays unique only
                            // while rows are added to gRecibos and never removed.
                            int gRecibos_0_NumDoc = data.Tables["gRecibos"].Rows.Count;
                            System.Data.DataRow gRecibos_0 = data.Tables["gRecibos"].NewRow();
                            gRecibos_0["NUM_DOC"] = gRecibos_0_NumDoc + 1;
                            // Stamped with the local time of insertion in the same H:mm:ss format
                            // as the dates above. USUARIO takes the initials of the current global
                            // user.
                            gRecibos_0["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                            gRecibos_0["USUARIO"] = GLOBAL.gUsuario.Iniciales;
                            // The parent number, parent block and header counter are the same
                            // constants on every receipt row.
                            gRecibos_0["NUMDOCPADRE"] = 0;
                            gRecibos_0["BLQPADRE"] = 0;
                            gRecibos_0["CONT_ENC"] = 1;
                            gRecibos_0["ClaveNomina"] = claveNomina;
                            gRecibos_0["ComprobanteId"] = ComprobanteId;
                            // Each column is copied only if the source table has it, and DBNull is
                            // stored otherwise. This lets the 1.1 and 1.2 readers produce
                            // different column sets without this loop failing. The gRecibos table
                            // itself must contain every column named here, or the assignment
                            // throws.
                            gRecibos_0["TipoNomina"] = NominaBook.Table.Columns.Contains("TipoNomina") ? NominaBook["TipoNomina"] : DBNull.Value;
                            gRecibos_0["EmisorCurp"] = NominaBook.Table.Columns.Contains("EmisorCurp") ? NominaBook["EmisorCurp"] : DBNull.Value;
                            gRecibos_0["Sindicalizado"] = NominaBook.Table.Columns.Contains("Sindicalizado") ? NominaBook["Sindicalizado"] : DBNull.Value;
                            gRecibos_0["ClaveEntFed"] = NominaBook.Table.Columns.Contains("ClaveEntFed") ? NominaBook["ClaveEntFed"] : DBNull.Value;
                            gRecibos_0["SubRFCLabora"] = NominaBook.Table.Columns.Contains("SubRFCLabora") ? NominaBook["SubRFCLabora"] : DBNull.Value;
                            gRecibos_0["TipoOtroPago"] = NominaBook.Table.Columns.Contains("TipoOtroPago") ? NominaBook["TipoOtroPago"] : DBNull.Value;
                            gRecibos_0["OtroPagoClave"] = NominaBook.Table.Columns.Contains("OtroPagoClave") ? NominaBook["OtroPagoClave"] : DBNull.Value;
                            gRecibos_0["Version"] = NominaBook.Table.Columns.Contains("Version") ? NominaBook["Version"] : DBNull.Value;
                            gRecibos_0["Series_Folios"] = NominaBook.Table.Columns.Contains("Series_Folios") ? NominaBook["Series_Folios"] : DBNull.Value;
                            gRecibos_0["ConceptoPago"] = NominaBook.Table.Columns.Contains("ConceptoPago") ? NominaBook["ConceptoPago"] : DBNull.Value;
                            gRecibos_0["FormaPago"] = NominaBook.Table.Columns.Contains("FormaPago") ? NominaBook["FormaPago"] : DBNull.Value;
                            gRecibos_0["CondicionesDePago"] = NominaBook.Table.Columns.Contains("CondicionesDePago") ? NominaBook["CondicionesDePago"] : DBNull.Value;
                            gRecibos_0["MetodoPago"] = NominaBook.Table.Columns.Contains("MetodoPago") ? NominaBook["MetodoPago"] : DBNull.Value;
                            gRecibos_0["ErrorMessage"] = NominaBook.Table.Columns.Contains("ErrorMessage") ? NominaBook["ErrorMessage"] : DBNull.Value;
                            gRecibos_0["NoInterior"] = NominaBook.Table.Columns.Contains("NoInterior") ? NominaBook["NoInterior"] : DBNull.Value;
                            // For the second and later groups these are the values left by
                            // InsertGenericDOC, which ties those rows to the document it created.
                            gRecibos_0["IdOperation"] = IdOperation;
                            gRecibos_0["Folio"] = NominaBook.Table.Columns.Contains("Folio") ? NominaBook["Folio"] : DBNull.Value;
                            gRecibos_0["TipoRegimen"] = NominaBook.Table.Columns.Contains("TipoRegimen") ? NominaBook["TipoRegimen"] : DBNull.Value;
                            gRecibos_0["TipoPercepcion_Deduccion"] = NominaBook.Table.Columns.Contains("TipoPercepcion_Deduccion") ? NominaBook["TipoPercepcion_Deduccion"] : DBNull.Value;
                            gRecibos_0["TipoMovimiento"] = NominaBook.Table.Columns.Contains("TipoMovimiento") ? NominaBook["TipoMovimiento"] : DBNull.Value;
                            gRecibos_0["TipoJornada"] = NominaBook.Table.Columns.Contains("TipoJornada") ? NominaBook["TipoJornada"] : DBNull.Value;
                            gRecibos_0["TipoHorasExtra"] = NominaBook.Table.Columns.Contains("TipoHorasExtra") ? NominaBook["TipoHorasExtra"] : DBNull.Value;
                            gRecibos_0["TipoContrato"] = NominaBook.Table.Columns.Contains("TipoContrato") ? NominaBook["TipoContrato"] : DBNull.Value;
                            gRecibos_0["Sucursal"] = NominaBook.Table.Columns.Contains("Sucursal") ? NominaBook["Sucursal"] : DBNull.Value;
                            gRecibos_0["Serie"] = NominaBook.Table.Columns.Contains("Serie") ? NominaBook["Serie"] : DBNull.Value;
                            gRecibos_0["RiesgoPuesto"] = NominaBook.Table.Columns.Contains("RiesgoPuesto") ? NominaBook["RiesgoPuesto"] : DBNull.Value;
                            gRecibos_0["RFC"] = NominaBook.Table.Columns.Contains("RFC") ? NominaBook["RFC"] : DBNull.Value;
                            gRecibos_0["RegistroPatronal"] = NominaBook.Table.Columns.Contains("RegistroPatronal") ? NominaBook["RegistroPatronal"] : DBNull.Value;
                            gRecibos_0["RfcPatronOrigen"] = NominaBook.Table.Columns.Contains("RfcPatronOrigen") ? NominaBook["RfcPatronOrigen"] : DBNull.Value;
                            gRecibos_0["Referencia"] = NominaBook.Table.Columns.Contains("Referencia") ? NominaBook["Referencia"] : DBNull.Value;
                            gRecibos_0["RazonSocial"] = NominaBook.Table.Columns.Contains("RazonSocial") ? NominaBook["RazonSocial"] : DBNull.Value;
                            gRecibos_0["Puesto"] = NominaBook.Table.Columns.Contains("Puesto") ? NominaBook["Puesto"] : DBNull.Value;
                            gRecibos_0["PeriodicidadPago"] = NominaBook.Table.Columns.Contains("PeriodicidadPago") ? NominaBook["PeriodicidadPago"] : DBNull.Value;
                            gRecibos_0["Pais"] = NominaBook.Table.Columns.Contains("Pais") ? NominaBook["Pais"] : DBNull.Value;
                            gRecibos_0["NumSeguridadSocial"] = NominaBook.Table.Columns.Contains("NumSeguridadSocial") ? NominaBook["NumSeguridadSocial"] : DBNull.Value;
                            gRecibos_0["NumEmpleado"] = NominaBook.Table.Columns.Contains("NumEmpleado") ? NominaBook["NumEmpleado"] : DBNull.Value;
                            gRecibos_0["NoExterior"] = NominaBook.Table.Columns.Contains("NoExterior") ? NominaBook["NoExterior"] : DBNull.Value;
                            gRecibos_0["NoControl"] = NominaBook.Table.Columns.Contains("NoControl") ? NominaBook["NoControl"] : DBNull.Value;
                            gRecibos_0["Municipio"] = NominaBook.Table.Columns.Contains("Municipio") ? NominaBook["Municipio"] : DBNull.Value;
                            gRecibos_0["Moneda"] = NominaBook.Table.Columns.Contains("Moneda") ? NominaBook["Moneda"] : DBNull.Value;
                            gRecibos_0["Localidad"] = NominaBook.Table.Columns.Contains("Localidad") ? NominaBook["Localidad"] : DBNull.Value;
                            gRecibos_0["Estado"] = NominaBook.Table.Columns.Contains("Estado") ? NominaBook["Estado"] : DBNull.Value;
                            gRecibos_0["Email"] = NominaBook.Table.Columns.Contains("Email") ? NominaBook["Email"] : DBNull.Value;
                            gRecibos_0["Departamento"] = NominaBook.Table.Columns.Contains("Departamento") ? NominaBook["Departamento"] : DBNull.Value;
                            gRecibos_0["CURP"] = NominaBook.Table.Columns.Contains("CURP") ? NominaBook["CURP"] : DBNull.Value;
                            gRecibos_0["Concepto"] = NominaBook.Table.Columns.Contains("Concepto") ? NominaBook["Concepto"] : DBNull.Value;
                            gRecibos_0["Colonia"] = NominaBook.Table.Columns.Contains("Colonia") ? NominaBook["Colonia"] : DBNull.Value;
                            gRecibos_0["CodigoPostal"] = NominaBook.Table.Columns.Contains("CodigoPostal") ? NominaBook["CodigoPostal"] : DBNull.Value;
                            gRecibos_0["Clave"] = NominaBook.Table.Columns.Contains("Clave") ? NominaBook["Clave"] : DBNull.Value;
                            gRecibos_0["CLABE"] = NominaBook.Table.Columns.Contains("CLABE") ? NominaBook["CLABE"] : DBNull.Value;
                            gRecibos_0["Calle"] = NominaBook.Table.Columns.Contains("Calle") ? NominaBook["Calle"] : DBNull.Value;
                            gRecibos_0["Banco"] = NominaBook.Table.Columns.Contains("Banco") ? NominaBook["Banco"] : DBNull.Value;
                            gRecibos_0["CuentaBancaria"] = NominaBook.Table.Columns.Contains("CuentaBancaria") ? NominaBook["CuentaBancaria"] : DBNull.Value;
                            gRecibos_0["Antiguedad"] = NominaBook.Table.Columns.Contains("Antiguedad") ? NominaBook["Antiguedad"] : DBNull.Value;
                            gRecibos_0["OrigenRecurso"] = NominaBook.Table.Columns.Contains("OrigenRecurso") ? NominaBook["OrigenRecurso"] : DBNull.Value;
                            gRecibos_0["OtroPagoConcepto"] = NominaBook.Table.Columns.Contains("OtroPagoConcepto") ? NominaBook["OtroPagoConcepto"] : DBNull.Value;
                            gRecibos_0["FechaPago"] = NominaBook.Table.Columns.Contains("FechaPago") ? NominaBook["FechaPago"] : DBNull.Value;
                            gRecibos_0["FechaInicioRelLaboral"] = NominaBook.Table.Columns.Contains("FechaInicioRelLaboral") ? NominaBook["FechaInicioRelLaboral"] : DBNull.Value;
                            // Only FechaInicioRelLaboral is reformatted to text. FechaPago,
                            // FechaInicialPago and FechaFinalPago are stored as the source holds
                            // them.
                            if (gRecibos_0["FechaInicioRelLaboral"] != DBNull.Value)
                                gRecibos_0["FechaInicioRelLaboral"] = Convert.ToDateTime(NominaBook["FechaInicioRelLaboral"]).ToString("yyyy-MM-dd H:mm:ss");
                            gRecibos_0["FechaInicialPago"] = NominaBook.Table.Columns.Contains("FechaInicialPago") ? NominaBook["FechaInicialPago"] : DBNull.Value;
                            gRecibos_0["FechaFinalPago"] = NominaBook.Table.Columns.Contains("FechaFinalPago") ? NominaBook["FechaFinalPago"] : DBNull.Value;
                            gRecibos_0["IsInGuardata"] = NominaBook.Table.Columns.Contains("IsInGuardata") ? NominaBook["IsInGuardata"] : DBNull.Value;
                            gRecibos_0["IsCanceled"] = NominaBook.Table.Columns.Contains("IsCanceled") ? NominaBook["IsCanceled"] : DBNull.Value;
                            gRecibos_0["IdBitacora"] = NominaBook.Table.Columns.Contains("IdBitacora") ? NominaBook["IdBitacora"] : DBNull.Value;
                            gRecibos_0["Procesado"] = NominaBook.Table.Columns.Contains("Procesado") ? NominaBook["Procesado"] : DBNull.Value;
                            gRecibos_0["Total"] = NominaBook.Table.Columns.Contains("Total") ? NominaBook["Total"] : DBNull.Value;
                            gRecibos_0["TipoIncapacidad"] = NominaBook.Table.Columns.Contains("TipoIncapacidad") ? NominaBook["TipoIncapacidad"] : DBNull.Value;
                            gRecibos_0["TipodeCambio"] = NominaBook.Table.Columns.Contains("TipodeCambio") ? NominaBook["TipodeCambio"] : DBNull.Value;
                            gRecibos_0["Subtotal"] = NominaBook.Table.Columns.Contains("Subtotal") ? NominaBook["Subtotal"] : DBNull.Value;
                            gRecibos_0["SalarioDiarioIntegrado"] = NominaBook.Table.Columns.Contains("SalarioDiarioIntegrado") ? NominaBook["SalarioDiarioIntegrado"] : DBNull.Value;
                            gRecibos_0["SalarioBaseCotApor"] = NominaBook.Table.Columns.Contains("SalarioBaseCotApor") ? NominaBook["SalarioBaseCotApor"] : DBNull.Value;
                            gRecibos_0["NumDiasPagados"] = NominaBook.Table.Columns.Contains("NumDiasPagados") ? NominaBook["NumDiasPagados"] : DBNull.Value;
                            gRecibos_0["IVAImporte"] = NominaBook.Table.Columns.Contains("IVAImporte") ? NominaBook["IVAImporte"] : DBNull.Value;
                            gRecibos_0["ImportePagadoHorasExtra"] = NominaBook.Table.Columns.Contains("ImportePagadoHorasExtra") ? NominaBook["ImportePagadoHorasExtra"] : DBNull.Value;
                            gRecibos_0["ImporteGravado"] = NominaBook.Table.Columns.Contains("ImporteGravado") ? NominaBook["ImporteGravado"] : DBNull.Value;
                            gRecibos_0["ImporteExento"] = NominaBook.Table.Columns.Contains("ImporteExento") ? NominaBook["ImporteExento"] : DBNull.Value;
                            gRecibos_0["HorasExtra"] = NominaBook.Table.Columns.Contains("HorasExtra") ? NominaBook["HorasExtra"] : DBNull.Value;
                            gRecibos_0["DiasIncapacidad"] = NominaBook.Table.Columns.Contains("DiasIncapacidad") ? NominaBook["DiasIncapacidad"] : DBNull.Value;
                            gRecibos_0["DiasHorasExtra"] = NominaBook.Table.Columns.Contains("DiasHorasExtra") ? NominaBook["DiasHorasExtra"] : DBNull.Value;
                            gRecibos_0["DescuentoIncapacidad"] = NominaBook.Table.Columns.Contains("DescuentoIncapacidad") ? NominaBook["DescuentoIncapacidad"] : DBNull.Value;
                            gRecibos_0["MontoRecursoPropio"] = NominaBook.Table.Columns.Contains("MontoRecursoPropio") ? NominaBook["MontoRecursoPropio"] : DBNull.Value;
                            gRecibos_0["SubPorcentajeTiempo"] = NominaBook.Table.Columns.Contains("SubPorcentajeTiempo") ? NominaBook["SubPorcentajeTiempo"] : DBNull.Value;
                            gRecibos_0["AccionValorMercado"] = NominaBook.Table.Columns.Contains("AccionValorMercado") ? NominaBook["AccionValorMercado"] : DBNull.Value;
                            gRecibos_0["AccionPrecioAlOtorgarse"] = NominaBook.Table.Columns.Contains("AccionPrecioAlOtorgarse") ? NominaBook["AccionPrecioAlOtorgarse"] : DBNull.Value;
                            gRecibos_0["JubTotalPagado"] = NominaBook.Table.Columns.Contains("JubTotalPagado") ? NominaBook["JubTotalPagado"] : DBNull.Value;
                            gRecibos_0["JubTotalParcialidad"] = NominaBook.Table.Columns.Contains("JubTotalParcialidad") ? NominaBook["JubTotalParcialidad"] : DBNull.Value;
                            gRecibos_0["JubMontoDiario"] = NominaBook.Table.Columns.Contains("JubMontoDiario") ? NominaBook["JubMontoDiario"] : DBNull.Value;
                            gRecibos_0["JubIngresoAcumulable"] = NominaBook.Table.Columns.Contains("JubIngresoAcumulable") ? NominaBook["JubIngresoAcumulable"] : DBNull.Value;
                            gRecibos_0["JubIngresoNoAcumulable"] = NominaBook.Table.Columns.Contains("JubIngresoNoAcumulable") ? NominaBook["JubIngresoNoAcumulable"] : DBNull.Value;
                            gRecibos_0["SepTotalPagado"] = NominaBook.Table.Columns.Contains("SepTotalPagado") ? NominaBook["SepTotalPagado"] : DBNull.Value;
                            gRecibos_0["SepNumAniosServicio"] = NominaBook.Table.Columns.Contains("SepNumAniosServicio") ? NominaBook["SepNumAniosServicio"] : DBNull.Value;
                            gRecibos_0["SepUltimoSueldoMensOrd"] = NominaBook.Table.Columns.Contains("SepUltimoSueldoMensOrd") ? NominaBook["SepUltimoSueldoMensOrd"] : DBNull.Value;
                            gRecibos_0["SepIngresoAcumulable"] = NominaBook.Table.Columns.Contains("SepIngresoAcumulable") ? NominaBook["SepIngresoAcumulable"] : DBNull.Value;
                            gRecibos_0["SepIngresoNoAcumulable"] = NominaBook.Table.Columns.Contains("SepIngresoNoAcumulable") ? NominaBook["SepIngresoNoAcumulable"] : DBNull.Value;
                            gRecibos_0["OtroPagoImporte"] = NominaBook.Table.Columns.Contains("OtroPagoImporte") ? NominaBook["OtroPagoImporte"] : DBNull.Value;
                            gRecibos_0["OtroPagoSubsidioCausado"] = NominaBook.Table.Columns.Contains("OtroPagoSubsidioCausado") ? NominaBook["OtroPagoSubsidioCausado"] : DBNull.Value;
                            gRecibos_0["CompensacionSaldoAFavor"] = NominaBook.Table.Columns.Contains("CompensacionSaldoAFavor") ? NominaBook["CompensacionSaldoAFavor"] : DBNull.Value;
                            gRecibos_0["CompensacionAnio"] = NominaBook.Table.Columns.Contains("CompensacionAnio") ? NominaBook["CompensacionAnio"] : DBNull.Value;
                            gRecibos_0["CompensacionRemanenteSalFav"] = NominaBook.Table.Columns.Contains("CompensacionRemanenteSalFav") ? NominaBook["CompensacionRemanenteSalFav"] : DBNull.Value;
                            gRecibos_0["DeduccionImporte"] = NominaBook.Table.Columns.Contains("DeduccionImporte") ? NominaBook["DeduccionImporte"] : DBNull.Value;
                            gRecibos_0["ImporteMonetario"] = NominaBook.Table.Columns.Contains("ImporteMonetario") ? NominaBook["ImporteMonetario"] : DBNull.Value;
                            // No AcceptChanges follows, so these rows stay in the Added state,
                            // unlike the master and header rows.
                            gRecibos_0.Table.Rows.Add(gRecibos_0);
                        }

                        // Incremented after the group's rows are written, so group n uses the
                        // suffix n minus 1.
                        Joins++;
                    }
                }

            }
            catch (Exception ex)
                {
                // Any failure, such as a bad row index or a missing column, reaches the caller as
                // a plain Exception carrying only the original message, without its type or stack
                // trace. Rows already added to gRecibos and changes already accepted on gMaestra
                // and gComprobanteENC remain.
                throw new Exception(ex.Message);
                }
            }

        /// <summary>
        /// Copies the fields this loader needs from a 3.3 comprobante into a new 3.2 object, so the
        /// payroll readers deal with a single shape. Complemento, Emisor, Receptor and Conceptos on
        /// the source are dereferenced without checks. A null one throws, and the catch rethrows it
        /// with the LoadComprobanteNomina prefix.
        /// </summary>
        public Comprobante LoadComprobanteNomina33to32(CFDlibSerializer.Entities.Cfd33.Comprobante Comprobante33)
        {
            try
            {
                Comprobante comprobante = new Comprobante();

                comprobante.Complemento = new ComprobanteComplemento();
                // The complement content is assigned directly here, whereas the 4.0 converter
                // builds a list with ToList.
                comprobante.Complemento.Any = Comprobante33.Complemento.Any;

                comprobante.Emisor = new ComprobanteEmisor();
                comprobante.Emisor.rfc = Comprobante33.Emisor.Rfc;
                comprobante.Emisor.nombre = Comprobante33.Emisor.Nombre;
                comprobante.Receptor = new ComprobanteReceptor();
                comprobante.Receptor.rfc = Comprobante33.Receptor.Rfc;
                comprobante.Receptor.nombre = Comprobante33.Receptor.Nombre;
                // No address is read from the source. Every field is set to an empty string so
                // that the 3.2 receiver has a non-null Domicilio.
                comprobante.Receptor.Domicilio = new t_Ubicacion();
                comprobante.Receptor.Domicilio.calle = "";
                comprobante.Receptor.Domicilio.noExterior = "";
                comprobante.Receptor.Domicilio.noInterior = "";
                comprobante.Receptor.Domicilio.referencia = "";
                comprobante.Receptor.Domicilio.colonia = "";
                comprobante.Receptor.Domicilio.localidad = "";
                comprobante.Receptor.Domicilio.municipio = "";
                comprobante.Receptor.Domicilio.estado = "";
                comprobante.Receptor.Domicilio.pais = "";
                comprobante.Receptor.Domicilio.codigoPostal = "";

                comprobante.serie = Comprobante33.Serie;
                comprobante.folio = Comprobante33.Folio;
                comprobante.Moneda = Comprobante33.Moneda;
                // TipoCambio is stored as text via ToString. The 3.3 payment fields map onto the
                // 3.2 names: MetodoPago to metodoDePago and FormaPago to formaDePago.
                comprobante.TipoCambio = Comprobante33.TipoCambio.ToString();
                comprobante.metodoDePago = Comprobante33.MetodoPago;
                comprobante.condicionesDePago = Comprobante33.CondicionesDePago;
                comprobante.formaDePago = Comprobante33.FormaPago;
                comprobante.subTotal = Comprobante33.SubTotal;
                comprobante.total = Comprobante33.Total;
                comprobante.Conceptos = new List<ComprobanteConcepto>();

                // Each source concepto yields one 3.2 concepto in the same order. The unit code
                // ClaveUnidad is what goes into unidad.
                foreach (var con in Comprobante33.Conceptos)
                {
                    ComprobanteConcepto section = new ComprobanteConcepto();

                    section.cantidad = con.Cantidad;
                    section.descripcion = con.Descripcion;
                    section.importe = con.Importe;
                    section.noIdentificacion = con.NoIdentificacion;
                    section.unidad = con.ClaveUnidad;
                    section.valorUnitario = con.ValorUnitario;

                    comprobante.Conceptos.Add(section);
                }

                // Indexes the first concepto directly, so a comprobante with no conceptos throws
                // here and reaches the catch.
                comprobante.Conceptos[0].descripcion = Comprobante33.Conceptos[0].Descripcion;
                return comprobante;
            }
            catch (Exception ex)
            {
                throw new Exception("LoadComprobanteNomina: " + ex.Message);
            }
        }
        /// <summary>
        /// Applies the same mapping as the 3.3 converter to a 4.0 comprobante, with two
        /// differences: the complement entries are copied into a list, and the payment fields are
        /// normalised. It uses the same error prefix, so the message alone does not show which
        /// converter failed.
        /// </summary>
        public CFDlibSerializer.Entities.Cfd32.Comprobante LoadComprobanteNomina40to32(CFDlibSerializer.Entities.Cfd40.Comprobante Comprobante40)
        {
            try
                {
                CFDlibSerializer.Entities.Cfd32.Comprobante comprobante = new CFDlibSerializer.Entities.Cfd32.Comprobante();

                comprobante.Complemento = new CFDlibSerializer.Entities.Cfd32.ComprobanteComplemento();
                // ToList builds a new list of the complement entries. It throws if Any is null.
                comprobante.Complemento.Any = Comprobante40.Complemento.Any.ToList();

                comprobante.Emisor = new CFDlibSerializer.Entities.Cfd32.ComprobanteEmisor();
                comprobante.Emisor.rfc = Comprobante40.Emisor.Rfc;
                comprobante.Emisor.nombre = Comprobante40.Emisor.Nombre;
                comprobante.Receptor = new CFDlibSerializer.Entities.Cfd32.ComprobanteReceptor();
                comprobante.Receptor.rfc = Comprobante40.Receptor.Rfc;
                comprobante.Receptor.nombre = Comprobante40.Receptor.Nombre;
                comprobante.Receptor.Domicilio = new CFDlibSerializer.Entities.Cfd32.t_Ubicacion();
                comprobante.Receptor.Domicilio.calle = "";
                comprobante.Receptor.Domicilio.noExterior = "";
                comprobante.Receptor.Domicilio.noInterior = "";
                comprobante.Receptor.Domicilio.referencia = "";
                comprobante.Receptor.Domicilio.colonia = "";
                comprobante.Receptor.Domicilio.localidad = "";
                comprobante.Receptor.Domicilio.municipio = "";
                comprobante.Receptor.Domicilio.estado = "";
                comprobante.Receptor.Domicilio.pais = "";
                comprobante.Receptor.Domicilio.codigoPostal = "";

                comprobante.serie = Comprobante40.Serie;
                comprobante.folio = Comprobante40.Folio;
                comprobante.Moneda = Comprobante40.Moneda;
                comprobante.TipoCambio = Comprobante40.TipoCambio.ToString();
                // MetodoPago is turned into text with ToString here, while the 3.3 converter
                // assigns it directly.
                comprobante.metodoDePago = Comprobante40.MetodoPago.ToString();
                comprobante.condicionesDePago = Comprobante40.CondicionesDePago;
                // A null, empty or whitespace-only FormaPago is stored as string.Empty, so a value
                // of three spaces ends up as an empty string.
                comprobante.formaDePago = string.IsNullOrWhiteSpace(Comprobante40.FormaPago) ? string.Empty : Comprobante40.FormaPago;
                comprobante.subTotal = Comprobante40.SubTotal;
                comprobante.total = Comprobante40.Total;
                comprobante.Conceptos = new List<CFDlibSerializer.Entities.Cfd32.ComprobanteConcepto>();
                foreach (var con in Comprobante40.Conceptos)
                    {
                    CFDlibSerializer.Entities.Cfd32.ComprobanteConcepto section = new CFDlibSerializer.Entities.Cfd32.ComprobanteConcepto();

                    section.cantidad = con.Cantidad;
                    section.descripcion = con.Descripcion;
                    section.importe = con.Importe;
                    section.noIdentificacion = con.NoIdentificacion;
                    section.unidad = con.ClaveUnidad;
                    section.valorUnitario = con.ValorUnitario;

                    comprobante.Conceptos.Add(section);
                    }

                // As in the 3.3 converter, an empty Conceptos list makes this index throw, and the
                // catch adds the LoadComprobanteNomina prefix.
                comprobante.Conceptos[0].descripcion = Comprobante40.Conceptos[0].Descripcion;
                return comprobante;
                }
            catch (Exception ex)
            {
                throw new Exception("LoadComprobanteNomina: " + ex.Message);
            }
        }
    }
    }
