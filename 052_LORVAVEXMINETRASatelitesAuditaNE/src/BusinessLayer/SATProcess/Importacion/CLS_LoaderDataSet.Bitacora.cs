/*
 * Records the outcome of importing one CFDI XML file and builds helper data for that import.
 * Load_gBitacora appends one row to the gBitacora log table and one row to the ResumeImport table,
 * both in the shared DataSet `data`; it takes the document number and origin from the matching
 * gMaestra row, so it expects that row to be added first. GetOrigen and its version adapters sort
 * a voucher into "Recibos de Nómina", "Clientes" or "Proveedores" by checking the issuer and
 * receiver RFCs against `_CompConInfos` and `LoaderSettings.RFCCompany`. CreateNomina12Object4_0
 * builds a NominaEntity from two sources: tables that an XML-to-DataSet read produced, and the raw
 * nomina12 elements inside the voucher's Complemento. GetAgrupacionId and ValidDate are small
 * lookups used during the same import.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data;
using System.Data.SqlClient;
using static LORVAVEX.EVRERA.GLOBAL;

using LORVAVEX.EVRERA.DATA.PROVIDERS;
using CFDlibSerializer.Entities.Cfd40;
using CFDLib.Entities.Complementos.Nomina12;
using CFDlibSerializer.Entities;

using CFDLib.Entities.Complementos.Nomina12;
using CFDlibSerializer.Entities.Cfd40;

using LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using CFDLib.Entities.Complementos.TimbreFiscalDigital11;
using CFDLib.Entities.Complementos.Implocal10;

using CFDLib.Entities.Complementos.ImpuestosLocales;
using CFDLib.Entities.Complementos.ImpuestosLocales.v1_0;
using LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3;

using System.IO;
using CFDLib.Entities.Complementos.TimbreFiscalDigital11;
using System.Xml;

using CFDLib.Entities.Complementos.TimbreFiscalDigital;

using CFDlibSerializer.Entities;
using CFDLib.Entities.Complementos.ImpuestosLocales.v1_0;
using CFDLib.Entities.Complementos.Pemex;
using MinetraLogic;
using CFDLib.Entities.Complementos.Pagos;
using CFDLib.Entities.Complementos.CartaPorte20;
using CFDlibSerializer.AddendaSCRAP;
using System.Xml.Linq;
using System.Xml.Serialization;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion
{
    public partial class CLS_LoaderDataSet
    {
        #region [metodos]
        /// <summary>
        /// Appends one gBitacora row and one ResumeImport row for the file at XmlFilePath. An empty
        /// or null ErrorMssgCFDI means success: the rows get "OK", the origin and the gMaestra
        /// document number. Any other value is stored as the message, and no gMaestra link is set.
        /// Because the gMaestra link comes from that table's last row, call this right after the
        /// file's own gMaestra row is added, and before any other file's row. A call for a failed
        /// file still reads gMaestra but does not use the result in the log row.
        /// </summary>
        private void Load_gBitacora(String XmlFilePath, String ErrorMssgCFDI)
        {
            try
            {
                // These defaults stay in place when gMaestra is empty, so a first file that failed
                // to load still gets a log row, with IdgMaestra unset and a ResumeImport IdMaestra
                // of 0.
                String origen = "Desconocido";
                String UUID = String.Empty;
                int Id_Factura = 0;


                // Count is used as a one-based position, so lastRowIndex - 1 is the newest
                // gMaestra row. A count of 0 skips the lookup entirely.
                int lastRowIndex = data.Tables["gMaestra"].Rows.Count;
                if (lastRowIndex > 0)
                {
                    UUID = data.Tables["gMaestra"].Rows[lastRowIndex - 1]["UUID"].ToString();
                    // Keeps the first 36 characters, the length of a hyphenated GUID string. A
                    // stored value shorter than 36 characters makes Substring throw, and the catch
                    // below rethrows that as a plain Exception.
                    UUID = UUID.Substring(0, 36);
                    // The filter selects every current gMaestra row with that UUID, and the first
                    // row of the view gives the document number and origin. If the same UUID was
                    // loaded more than once in this run, the values come from the first row of the
                    // view, not the newest one.
                    DataView dsDup = new DataView(data.Tables["gMaestra"], String.Format("UUID='{0}'", UUID), "UUID", DataViewRowState.CurrentRows);
                    Id_Factura = Convert.ToInt32(dsDup.ToTable().Rows[0]["NUM_DOC"]);
                    origen = dsDup.ToTable().Rows[0]["Origen"].ToString();
                }

                // The log number is the row count plus one, so the table is numbered 1, 2, 3… in
                // the order of insertion. For example, with 3 existing rows the new row gets
                // NUM_DOC 4. Numbers repeat if rows are ever removed from the table between calls.
                long gBitaCount = data.Tables["gBitacora"].Rows.Count + 1;
                DataRow newBitaRow = data.Tables["gBitacora"].NewRow();
                // The fixed header values (CVE_ENC 0, CONT_ENC 1, parent fields 0, change and
                // update fields DBNull) give a new, unedited log entry with no parent.
                newBitaRow["CVE_ENC"] = 0;
                newBitaRow["CVE_BLOQ"] = DBNull.Value;
                newBitaRow["NUM_DOC"] = gBitaCount;
                newBitaRow["FHA_ALTA"] = DateTime.Now;
                newBitaRow["FHA_CAMBIO"] = DBNull.Value;
                // The same login goes into both USUARIO and gUsuario. It is read from the global
                // gUsuario imported through `using static`.
                newBitaRow["USUARIO"] = gUsuario.Login;
                newBitaRow["ULTIMOUSR"] = DBNull.Value;
                newBitaRow["ACTUALIZADO"] = DBNull.Value;
                newBitaRow["NUMDOCPADRE"] = 0;
                newBitaRow["BLQPADRE"] = 0;
                newBitaRow["CONT_ENC"] = 1;
                newBitaRow["gUsuario"] = gUsuario.Login;
                newBitaRow["FileName"] = Path.GetFileName(XmlFilePath);
                newBitaRow["FullFileName"] = XmlFilePath;

                // Origen is only written for a successful import. On failure the column keeps
                // whatever default the table defines.
                if (String.IsNullOrEmpty(ErrorMssgCFDI))
                { newBitaRow["Origen"] = origen; }

                // The Message column holds either "OK" or the caller's error text, and
                // ResumeImport's Resultado below uses the same rule. Code that counts failures can
                // compare with "OK".
                newBitaRow["Message"] = String.IsNullOrEmpty(ErrorMssgCFDI) ? "OK" : ErrorMssgCFDI;
                // XML holds the file name without its extension, while FileName keeps the
                // extension and FullFileName keeps the whole path as passed in.
                newBitaRow["XML"] = Path.GetFileNameWithoutExtension(XmlFilePath);

                newBitaRow["Evento"] = "Importación";
                newBitaRow["FechaImportacion"] = DateTime.Now;
                newBitaRow["FechaDeEvento"] = DateTime.Now;

                // IdgMaestra links this log row to the gMaestra NUM_DOC found above, and is set
                // only when the import succeeded.
                if (String.IsNullOrEmpty(ErrorMssgCFDI))
                { newBitaRow["IdgMaestra"] = Id_Factura; }

                newBitaRow["SolicitudId"] = LoaderSettings.SolicitudId;
                newBitaRow.Table.Rows.Add(newBitaRow);

                //------------  Resume Import  -------------
                DataRow infoResume = data.Tables["ResumeImport"].NewRow();
                // On failure the UUID comes from the class member UUIDActive instead of gMaestra,
                // because the last gMaestra row may belong to an earlier file.
                infoResume["UUID"] = String.IsNullOrEmpty(ErrorMssgCFDI) ? UUID : this.UUIDActive;
                // A failed file gets IdMaestra 0 here, which keeps the column numeric even though
                // nothing was inserted into gMaestra.
                infoResume["IdMaestra"] = String.IsNullOrEmpty(ErrorMssgCFDI) ? Id_Factura : 0;
                infoResume["Resultado"] = String.IsNullOrEmpty(ErrorMssgCFDI) ? "OK" : ErrorMssgCFDI;
                infoResume["FileName"] = Path.GetFileName(XmlFilePath);
                infoResume.Table.Rows.Add(infoResume);
            }
            catch (Exception ex)
            {
                // Only the message is kept, so callers always get a base Exception, whatever the
                // original exception type was.
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Adapter for CFDI 3.2 vouchers, whose entity classes name the RFC property in lower case
        /// (rfc). It passes both RFCs and the parsed DataSet to GetOrigen unchanged. A null Emisor
        /// or Receptor throws before GetOrigen is called.
        /// </summary>
        private string GetOrigen_32(LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante comprobante, DataSet xmlDataSet)
        {
            return GetOrigen(comprobante.Emisor.rfc, comprobante.Receptor.rfc, xmlDataSet);
        }

        /// <summary>
        /// Adapter for CFDI 3.3 vouchers. It has the same behaviour as the 3.2 adapter but reads
        /// the Pascal-cased Rfc properties of that version's entity classes.
        /// </summary>
        private string GetOrigen_33(LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.Comprobante comprobante, DataSet xmlDataSet)
        {
            return GetOrigen(comprobante.Emisor.Rfc, comprobante.Receptor.Rfc, xmlDataSet);
        }

        /// <summary>
        /// Adapter for CFDI 4.0 vouchers, using the CFDlibSerializer Cfd40 entity classes. The
        /// result depends only on the two RFCs and the DataSet.
        /// </summary>
        private string GetOrigen_40(CFDlibSerializer.Entities.Cfd40.Comprobante comprobante, DataSet xmlDataSet)
        {
            return GetOrigen(comprobante.Emisor.Rfc, comprobante.Receptor.Rfc, xmlDataSet);
        }

        /// <summary>
        /// Returns the import category of a voucher. The payroll check comes first: if either side
        /// belongs to the company and xmlDataSet has a non-empty Nomina table, the result is
        /// "Recibos de Nómina". Otherwise the sender is checked before the receiver. For example, a
        /// voucher whose issuer and receiver RFCs both match the company, with no Nomina rows,
        /// returns "Clientes". A voucher where neither side matches throws with a Spanish message.
        /// A null RFC throws a NullReferenceException at Trim.
        /// </summary>
        public string GetOrigen(string rfcEmisor, string rfcReceptor, DataSet xmlDataSet)
        {
            try
            {
                bool IsSenderFacturak = IsFacturak(rfcEmisor.Trim());
                bool IsRecipientValidanet = IsValidaNet(rfcReceptor.Trim());


                // A null xmlDataSet or a DataSet without a Nomina table simply skips the payroll
                // category. It does not raise an error.
                if ((IsSenderFacturak || IsRecipientValidanet) &&
                    xmlDataSet != null && xmlDataSet.Tables.Contains("Nomina") && xmlDataSet.Tables["Nomina"].Rows.Count > 0)
                    return "Recibos de Nómina";


                // The sender is checked first, so the company's own issued vouchers are "Clientes"
                // even when the receiver also matches.
                if (IsSenderFacturak)
                    return "Clientes";

                if (IsRecipientValidanet)
                    return "Proveedores";

                // This exception is also rethrown through the catch below. Callers therefore see
                // the same message whether the RFCs matched nothing or some other step failed.
                throw new Exception("Este comprobante no fue emitido por, ni para esta empresa");
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// True when the trimmed issuer RFC equals the RFC of any entry in _CompConInfos, or else
        /// equals the trimmed LoaderSettings.RFCCompany. A null or empty list falls through to the
        /// company comparison. The comparison is ordinal in effect, and case-sensitive.
        /// </summary>
        private bool IsFacturak(string rfcEmisor)
        {
            // String.Compare with no options uses the current culture but keeps case. So
            // "abc010101xyz" does not match "ABC010101XYZ", and surrounding spaces on either side
            // are ignored because of the Trim calls.
            return this._CompConInfos != null && this._CompConInfos.Count > 0 && this._CompConInfos.Find(x => x.RFC.Trim() == rfcEmisor.Trim()) != null ?
                true : String.Compare(this.LoaderSettings.RFCCompany.Trim(), rfcEmisor.Trim()) == 0;
        }

        /// <summary>
        /// Same test as IsFacturak, applied to the receiver RFC. Find on an empty list returns
        /// null, so an empty _CompConInfos also falls through to the RFCCompany comparison.
        /// </summary>
        private bool IsValidaNet(string rfcReceptor)
        {
            return this._CompConInfos != null && this._CompConInfos.Find(x => x.RFC.Trim() == rfcReceptor.Trim()) != null ?
                true : String.Compare(this.LoaderSettings.RFCCompany.Trim(), rfcReceptor.Trim()) == 0;
        }

        /// <summary>
        /// Returns the Id of the "Sin clasificar" grouping for the given origin and voucher type,
        /// or 0 when none exists. It searches the cached _Agrupaciones list when that list is
        /// loaded, and otherwise asks _AgrupacionesSAT_BAL for each call. A loaded but empty list
        /// returns 0 without querying.
        /// </summary>
        public int GetAgrupacionId(string origen, string tipoComprobante)
        {
            if (this._Agrupaciones != null)
            {
                // All three conditions use exact string equality, so origin and type must match
                // the stored values character for character, as GetOrigen produces them.
                var item = this._Agrupaciones.Find(x => x.Origen == origen && x.TipoComprobante == tipoComprobante && x.Nombre == "Sin clasificar");
                return item == null ? 0 : item.Id;
            }
            else
            {
                // This path queries through the BAL object on every call, so loading _Agrupaciones
                // once avoids a lookup for each imported file.
                var item = this._AgrupacionesSAT_BAL.GetAgrupacionSinClasificar(origen, tipoComprobante);
                return item == null ? 0 : item.Id;
            }
        }


        /// <summary>
        /// Builds a payroll 1.2 entity for a CFDI 4.0 voucher and returns null when Ds has no
        /// Nomina table or no Nomina rows. Nomina totals, dates, deductions, incapacities and other
        /// payments come from tables in Ds. Emisor, Receptor and Percepciones are read again from
        /// the voucher's raw nomina12 XML elements. Each field is set only when its column or
        /// attribute exists, so absent data leaves the entity's defaults. Any exception is rethrown
        /// as a base Exception whose message carries the original stack trace.
        /// </summary>
        private NominaEntity CreateNomina12Object4_0(DataSet Ds, CFDlibSerializer.Entities.Cfd40.Comprobante Comprobante)
        {
            try
            {
                NominaEntity nom = new NominaEntity();

                // Only the first Nomina row is read, so if a DataSet held several payroll
                // complements, the header fields come from the first one.
                if (Ds != null && Ds.Tables.Contains("Nomina") && Ds.Tables["Nomina"].Rows.Count > 0)
                {
                    // Checking the column before reading matters because DataSet inference only
                    // creates columns for attributes that appeared in the source XML. Indexing a
                    // missing column would throw.
                    if (Ds.Tables["Nomina"].Columns.Contains("Version"))
                        nom.Version = Ds.Tables["Nomina"].Rows[0]["Version"].ToString();

                    if (Ds.Tables["Nomina"].Columns.Contains("TipoNomina"))
                        nom.TipoNomina = Ds.Tables["Nomina"].Rows[0]["TipoNomina"].ToString();

                    // Decimal fields are converted through their string form with
                    // Convert.ToDecimal(string), which parses using the current culture's number
                    // format.
                    if (Ds.Tables["Nomina"].Columns.Contains("TotalPercepciones") && Ds.Tables["Nomina"].Rows[0]["TotalPercepciones"] != DBNull.Value)
                        nom.TotalPercepciones = Convert.ToDecimal(Ds.Tables["Nomina"].Rows[0]["TotalPercepciones"].ToString());

                    if (Ds.Tables["Nomina"].Columns.Contains("TotalDeducciones") && Ds.Tables["Nomina"].Rows[0]["TotalDeducciones"] != DBNull.Value)
                        nom.TotalDeducciones = Convert.ToDecimal(Ds.Tables["Nomina"].Rows[0]["TotalDeducciones"].ToString());

                    if (Ds.Tables["Nomina"].Columns.Contains("TotalOtrosPagos") && Ds.Tables["Nomina"].Rows[0]["TotalOtrosPagos"] != DBNull.Value)
                        nom.TotalOtrosPagos = Convert.ToDecimal(Ds.Tables["Nomina"].Rows[0]["TotalOtrosPagos"].ToString());

                    if (Ds.Tables["Nomina"].Columns.Contains("NumDiasPagados") && Ds.Tables["Nomina"].Rows[0]["NumDiasPagados"] != DBNull.Value)
                        nom.NumDiasPagados = Convert.ToDecimal(Ds.Tables["Nomina"].Rows[0]["NumDiasPagados"].ToString());

                    // Dates are parsed without a DBNull check. An empty cell becomes an empty
                    // string through ToString, and DateTime.Parse throws on it, which ends the
                    // whole method.
                    if (Ds.Tables["Nomina"].Columns.Contains("FechaInicialPago"))
                        nom.FechaInicialPago = DateTime.Parse(Ds.Tables["Nomina"].Rows[0]["FechaInicialPago"].ToString());

                    if (Ds.Tables["Nomina"].Columns.Contains("FechaFinalPago"))
                        nom.FechaFinalPago = DateTime.Parse(Ds.Tables["Nomina"].Rows[0]["FechaFinalPago"].ToString());

                    if (Ds.Tables["Nomina"].Columns.Contains("FechaPago"))
                        nom.FechaPago = DateTime.Parse(Ds.Tables["Nomina"].Rows[0]["FechaPago"].ToString());

                    // Deducciones is created only when its table has rows. A payroll without
                    // deductions leaves nom.Deducciones at its default.
                    if (Ds.Tables.Contains("Deducciones") && Ds.Tables["Deducciones"].Rows.Count > 0)
                    {
                        nom.Deducciones = new DeduccionesEntity();

                        if (Ds.Tables["Deducciones"].Columns.Contains("TotalImpuestosRetenidos") && Ds.Tables["Deducciones"].Rows[0]["TotalImpuestosRetenidos"] != DBNull.Value)
                            nom.Deducciones.TotalImpuestosRetenidos = Convert.ToDecimal(Ds.Tables["Deducciones"].Rows[0]["TotalImpuestosRetenidos"].ToString());

                        if (Ds.Tables["Deducciones"].Columns.Contains("TotalOtrasDeducciones") && Ds.Tables["Deducciones"].Rows[0]["TotalOtrasDeducciones"] != DBNull.Value)
                            nom.Deducciones.TotalOtrasDeducciones = Convert.ToDecimal(Ds.Tables["Deducciones"].Rows[0]["TotalOtrasDeducciones"].ToString());

                        // If a Deducciones row exists but the Deduccion table is missing or empty,
                        // the method throws "Este archivo no tiene nodo deduccion." and no entity
                        // is returned.
                        if (Ds.Tables.Contains("Deduccion") && Ds.Tables["Deduccion"].Rows.Count > 0)
                        {

                            // Every row of the Deduccion table is added, not only the children of
                            // one Deducciones row, so the list follows the table's row order.
                            nom.Deducciones.Deducciones = new List<DeduccionEntity>();

                            foreach (DataRow deduccionRow in Ds.Tables["Deduccion"].Rows)
                            {
                                DeduccionEntity deduccion = new DeduccionEntity();

                                if (Ds.Tables["Deduccion"].Columns.Contains("Clave"))
                                    deduccion.Clave = deduccionRow["Clave"].ToString();

                                if (Ds.Tables["Deduccion"].Columns.Contains("Concepto"))
                                    deduccion.Concepto = deduccionRow["Concepto"].ToString();

                                if (Ds.Tables["Deduccion"].Columns.Contains("Importe") && deduccionRow["Importe"] != DBNull.Value)
                                    deduccion.Importe = Convert.ToDecimal(deduccionRow["Importe"].ToString());

                                if (Ds.Tables["Deduccion"].Columns.Contains("TipoDeduccion"))
                                    deduccion.TipoDeduccion = deduccionRow["TipoDeduccion"].ToString();


                                nom.Deducciones.Deducciones.Add(deduccion);

                            }
                        }
                        else
                            throw new Exception("Este archivo no tiene nodo deduccion.");
                    }


                    // Both the container table and the item table must exist. Incapacity rows that
                    // are present without an Incapacidades table are ignored.
                    if (Ds.Tables.Contains("Incapacidades") && Ds.Tables.Contains("Incapacidad") && Ds.Tables["Incapacidad"].Rows.Count > 0)
                    {
                        nom.Incapacidades = new List<IncapacidadEntity>();
                        foreach (DataRow incapacidadRow in Ds.Tables["Incapacidad"].Rows)
                        {
                            IncapacidadEntity incapacidad = new IncapacidadEntity();

                            if (Ds.Tables["Incapacidad"].Columns.Contains("ImporteMonetario") && incapacidadRow["ImporteMonetario"] != DBNull.Value)
                                incapacidad.ImporteMonetario = Convert.ToDecimal(incapacidadRow["ImporteMonetario"].ToString());

                            // Days are converted with Convert.ToInt32, so a decimal text value
                            // such as "1.5" throws a FormatException here.
                            if (Ds.Tables["Incapacidad"].Columns.Contains("DiasIncapacidad") && incapacidadRow["DiasIncapacidad"] != DBNull.Value)
                                incapacidad.DiasIncapacidad = Convert.ToInt32(incapacidadRow["DiasIncapacidad"].ToString());

                            if (Ds.Tables["Incapacidad"].Columns.Contains("TipoIncapacidad"))
                                incapacidad.TipoIncapacidad = incapacidadRow["TipoIncapacidad"].ToString();


                            nom.Incapacidades.Add(incapacidad);
                        }
                    }


                    // Like incapacities, other payments need both the OtrosPagos and OtroPago
                    // tables, and each OtroPago row becomes one entity in table order.
                    if (Ds.Tables.Contains("OtrosPagos") && Ds.Tables.Contains("OtroPago") && Ds.Tables["OtroPago"].Rows.Count > 0)
                    {
                        nom.OtrosPagos = new List<OtroPagoEntity>();

                        foreach (DataRow otroPagoRow in Ds.Tables["OtroPago"].Rows)
                        {
                            OtroPagoEntity otroPago = new OtroPagoEntity();

                            if (Ds.Tables["OtroPago"].Columns.Contains("TipoOtroPago"))
                                otroPago.TipoOtroPago = otroPagoRow["TipoOtroPago"].ToString();

                            if (Ds.Tables["OtroPago"].Columns.Contains("Clave"))
                                otroPago.Clave = otroPagoRow["Clave"].ToString();

                            if (Ds.Tables["OtroPago"].Columns.Contains("Concepto"))
                                otroPago.Concepto = otroPagoRow["Concepto"].ToString();

                            if (Ds.Tables["OtroPago"].Columns.Contains("Importe") && otroPagoRow["Importe"] != DBNull.Value)
                                otroPago.Importe = Convert.ToDecimal(otroPagoRow["Importe"].ToString());


                            // Each OtroPago receives only the subsidy and compensation rows nested
                            // under it. When there are several rows, the last one overwrites the
                            // earlier ones.
                            if (Ds.Tables.Contains("SubsidioAlEmpleo"))
                            {
                                // The relation name follows DataSet.ReadXml's Parent_Child naming
                                // for nested elements. The table check above avoids asking for a
                                // relation that was never inferred, which would throw.
                                foreach (DataRow suRow in otroPagoRow.GetChildRows("OtroPago_SubsidioAlEmpleo"))
                                {
                                    SubsidioAlEmpleoEntity sa = new SubsidioAlEmpleoEntity();
                                    if (Ds.Tables["SubsidioAlEmpleo"].Columns.Contains("SubsidioCausado") && suRow["SubsidioCausado"] != DBNull.Value)
                                        sa.SubsidioCausado = Convert.ToDecimal(suRow["SubsidioCausado"].ToString());

                                    otroPago.SubsidioAlEmpleo = sa;
                                }
                            }


                            if (Ds.Tables.Contains("CompensacionSaldosAFavor"))
                            {
                                foreach (DataRow csRow in otroPagoRow.GetChildRows("OtroPago_CompensacionSaldosAFavor"))
                                {
                                    CompensacionSaldosAFavorEntity cs = new CompensacionSaldosAFavorEntity();

                                    if (Ds.Tables["CompensacionSaldosAFavor"].Columns.Contains("SaldoAFavor") && csRow["SaldoAFavor"] != DBNull.Value)
                                        cs.SaldoAFavor = Convert.ToDecimal(csRow["SaldoAFavor"].ToString());

                                    // Año is parsed with int.Parse and no DBNull check, so an
                                    // empty year value throws and aborts the method.
                                    if (Ds.Tables["CompensacionSaldosAFavor"].Columns.Contains("Año"))
                                        cs.Año = int.Parse(csRow["Año"].ToString());

                                    if (Ds.Tables["CompensacionSaldosAFavor"].Columns.Contains("RemanenteSalFav") && csRow["RemanenteSalFav"] != DBNull.Value)
                                        cs.RemanenteSalFav = Convert.ToDecimal(csRow["RemanenteSalFav"].ToString());

                                    otroPago.CompensacionSaldosAFavor = cs;
                                }
                            }

                            nom.OtrosPagos.Add(otroPago);
                        }
                    }


                    // A null Complemento on the voucher throws a NullReferenceException here. An
                    // empty Any array skips every XML-based section, leaving Emisor, Receptor and
                    // Percepciones unset.
                    if (Comprobante.Complemento.Any != null && Comprobante.Complemento.Any.Length > 0)
                    {
                        foreach (XmlElement cnodes in Comprobante.Complemento.Any)
                        {
                            // The match is on the qualified name, so only elements written with
                            // the prefix "nomina12" are read. The same namespace under another
                            // prefix is skipped. If several such elements exist, each one
                            // overwrites the sections set by the previous one.
                            if (cnodes.Name == "nomina12:Nomina")
                            {
                                // GetElementsByTagName searches all descendants by qualified name,
                                // and only the first nomina12:Emisor found is used.
                                if (cnodes.GetElementsByTagName("nomina12:Emisor").Count > 0)
                                {
                                    nom.Emisor = new CFDLib.Entities.Complementos.Nomina12.EmisorEntity();

                                    // The element's OuterXml is parsed as a fragment and loaded
                                    // into a new DataSet. ReadXml then turns the element's
                                    // attributes into columns of the first table and nested
                                    // elements into further tables.
                                    XmlTextReader lector = new XmlTextReader(cnodes.GetElementsByTagName("nomina12:Emisor").Item(0).OuterXml, XmlNodeType.Element, null);
                                    DataSet nominaEmisorDs = new DataSet();
                                    nominaEmisorDs.ReadXml(lector);
                                    // If several rows exist in the first table, the loop below
                                    // leaves the values of the last row.
                                    if (nominaEmisorDs.Tables.Count > 0)
                                    {
                                        DataTable nominaEmisorDt = new DataTable();
                                        nominaEmisorDt = nominaEmisorDs.Tables[0];
                                        foreach (DataRow emisorRow in nominaEmisorDt.Rows)
                                        {
                                            if (nominaEmisorDt.Columns.Contains("RfcPatronOrigen"))
                                                nom.Emisor.RfcPatronOrigen = emisorRow["RfcPatronOrigen"].ToString();

                                            if (nominaEmisorDt.Columns.Contains("Curp"))
                                                nom.Emisor.Curp = emisorRow["Curp"].ToString();

                                            if (nominaEmisorDt.Columns.Contains("RegistroPatronal"))
                                                nom.Emisor.RegistroPatronal = emisorRow["RegistroPatronal"].ToString();
                                        }
                                    }

                                    // EntidadSNCF is only inferred as a table when the Emisor
                                    // element has that child. The entity created first stays in
                                    // place, empty, if the table has no rows.
                                    if (nominaEmisorDs.Tables.Contains("EntidadSNCF"))
                                    {
                                        nom.Emisor.EntidadSNCF = new EntidadSNCFEntity();

                                        DataTable dt = nominaEmisorDs.Tables["EntidadSNCF"];
                                        foreach (DataRow entidadRow in dt.Rows)

                                        {
                                            EntidadSNCFEntity entidad = new EntidadSNCFEntity();


                                            if (dt.Columns.Contains("OrigenRecurso"))
                                                entidad.OrigenRecurso = entidadRow["OrigenRecurso"].ToString();

                                            if (dt.Columns.Contains("MontoRecursoPropio") && entidadRow["MontoRecursoPropio"] != DBNull.Value)
                                                entidad.MontoRecursoPropio = Convert.ToDecimal(entidadRow["MontoRecursoPropio"].ToString());

                                            // Each row replaces the previous entity, so the last
                                            // EntidadSNCF row is kept.
                                            nom.Emisor.EntidadSNCF = entidad;
                                        }
                                    }



                                }

                                // Only the first nomina12:Receptor element is read, through the
                                // same fragment-to-DataSet step as Emisor.
                                if (cnodes.GetElementsByTagName("nomina12:Receptor").Count > 0)
                                {
                                    nom.Receptor = new CFDLib.Entities.Complementos.Nomina12.ReceptorEntity();
                                    XmlTextReader lector = new XmlTextReader(cnodes.GetElementsByTagName("nomina12:Receptor").Item(0).OuterXml, XmlNodeType.Element, null);

                                    DataSet nominaReceptorDs = new DataSet();
                                    nominaReceptorDs.ReadXml(lector);
                                    DataTable nominaReceptorDt = new DataTable();
                                    // Tables[0] is the inferred table for the Receptor element
                                    // itself. Its attributes are the columns checked below.
                                    nominaReceptorDt = nominaReceptorDs.Tables[0];


                                    // Fields are overwritten for each row, so the values that
                                    // remain are those of the last row.
                                    foreach (DataRow receptorRow in nominaReceptorDt.Rows)
                                    {
                                        if (nominaReceptorDt.Columns.Contains("ClaveEntFed"))
                                            nom.Receptor.ClaveEntFed = receptorRow["ClaveEntFed"].ToString();

                                        if (nominaReceptorDt.Columns.Contains("SalarioDiarioIntegrado") && receptorRow["SalarioDiarioIntegrado"] != DBNull.Value)
                                            nom.Receptor.SalarioDiarioIntegrado = Convert.ToDecimal(receptorRow["SalarioDiarioIntegrado"].ToString());

                                        if (nominaReceptorDt.Columns.Contains("SalarioBaseCotApor") && receptorRow["SalarioBaseCotApor"] != DBNull.Value)
                                            nom.Receptor.SalarioBaseCotApor = Convert.ToDecimal(receptorRow["SalarioBaseCotApor"].ToString());

                                        if (nominaReceptorDt.Columns.Contains("Banco"))
                                            nom.Receptor.Banco = receptorRow["Banco"].ToString();

                                        if (nominaReceptorDt.Columns.Contains("PeriodicidadPago"))
                                            nom.Receptor.PeriodicidadPago = receptorRow["PeriodicidadPago"].ToString();

                                        if (nominaReceptorDt.Columns.Contains("RiesgoPuesto"))
                                            nom.Receptor.RiesgoPuesto = receptorRow["RiesgoPuesto"].ToString();

                                        if (nominaReceptorDt.Columns.Contains("Puesto"))
                                            nom.Receptor.Puesto = receptorRow["Puesto"].ToString();

                                        if (nominaReceptorDt.Columns.Contains("Departamento"))
                                            nom.Receptor.Departamento = receptorRow["Departamento"].ToString();

                                        if (nominaReceptorDt.Columns.Contains("NumEmpleado"))
                                            nom.Receptor.NumEmpleado = receptorRow["NumEmpleado"].ToString();

                                        if (nominaReceptorDt.Columns.Contains("TipoRegimen"))
                                            nom.Receptor.TipoRegimen = receptorRow["TipoRegimen"].ToString();

                                        if (nominaReceptorDt.Columns.Contains("TipoJornada"))
                                            nom.Receptor.TipoJornada = receptorRow["TipoJornada"].ToString();

                                        if (nominaReceptorDt.Columns.Contains("Sindicalizado"))
                                            nom.Receptor.Sindicalizado = receptorRow["Sindicalizado"].ToString();

                                        if (nominaReceptorDt.Columns.Contains("TipoContrato"))
                                            nom.Receptor.TipoContrato = receptorRow["TipoContrato"].ToString();

                                        if (nominaReceptorDt.Columns.Contains("Antigüedad"))
                                            nom.Receptor.Antigüedad = receptorRow["Antigüedad"].ToString();

                                        // Like the header dates, this DateTime.Parse runs without
                                        // a DBNull check, so an empty value throws.
                                        if (nominaReceptorDt.Columns.Contains("FechaInicioRelLaboral"))
                                            nom.Receptor.FechaInicioRelLaboral = DateTime.Parse(receptorRow["FechaInicioRelLaboral"].ToString());

                                        if (nominaReceptorDt.Columns.Contains("NumSeguridadSocial"))
                                            nom.Receptor.NumSeguridadSocial = receptorRow["NumSeguridadSocial"].ToString();

                                        if (nominaReceptorDt.Columns.Contains("Curp"))
                                            nom.Receptor.Curp = receptorRow["Curp"].ToString();

                                        if (nominaReceptorDt.Columns.Contains("CuentaBancaria"))
                                            nom.Receptor.CuentaBancaria = receptorRow["CuentaBancaria"].ToString();

                                    }
                                    // Every SubContratacion row under the Receptor element is
                                    // added in document order. When the table is absent,
                                    // SubContrataciones stays unset rather than becoming an empty
                                    // list.
                                    if (nominaReceptorDs.Tables.Contains("SubContratacion"))
                                    {                                  

                                            nom.Receptor.SubContrataciones = new List<SubContratacionEntity>();
                                            foreach (DataRow subcRow in nominaReceptorDs.Tables["SubContratacion"].Rows)
                                            {
                                                SubContratacionEntity subcontra = new SubContratacionEntity();

                                                if (nominaReceptorDs.Tables["SubContratacion"].Columns.Contains("RfcLabora"))
                                                    subcontra.RfcLabora = subcRow["RfcLabora"].ToString();

                                                if (nominaReceptorDs.Tables["SubContratacion"].Columns.Contains("PorcentajeTiempo") && subcRow["PorcentajeTiempo"] != DBNull.Value)
                                                    subcontra.PorcentajeTiempo = Convert.ToDecimal(subcRow["PorcentajeTiempo"].ToString());

                                                nom.Receptor.SubContrataciones.Add(subcontra);
                                            }
                                        
                                    }


                                }

                                // Percepciones is read straight from XML attributes instead of a
                                // DataSet. Attribute names outside each switch are ignored.
                                if (cnodes.GetElementsByTagName("nomina12:Percepciones").Count > 0)

                                {
                                    // The totals come from the attributes of the first
                                    // nomina12:Percepciones element only.
                                    // Convert.ToDecimal(string) parses them with the current
                                    // culture.
                                    nom.Percepciones = new PercepcionesEntity();
                                    //Atributos de las percepciones
                                    foreach (XmlAttribute attpercepciones in cnodes.GetElementsByTagName("nomina12:Percepciones").Item(0).Attributes)
                                    {
                                        switch (attpercepciones.Name)
                                        {
                                            //obtiene los atributos generales de Percepciones
                                            case "TotalExento":
                                                nom.Percepciones.TotalExento = Convert.ToDecimal(attpercepciones.Value);
                                                break;
                                            case "TotalGravado":
                                                nom.Percepciones.TotalGravado = Convert.ToDecimal(attpercepciones.Value);
                                                break;
                                            case "TotalSueldos":
                                                nom.Percepciones.TotalSueldos = Convert.ToDecimal(attpercepciones.Value);
                                                break;
                                        }
                                    }

                                    // The list is created even when there are no Percepcion
                                    // children, so a Percepciones node always yields a list,
                                    // possibly empty.
                                    nom.Percepciones.Percepciones = new List<PercepcionEntity>();

                                    //recorre los nodos de Percepcion
                                    foreach (XmlNode nodesubPerc in cnodes.GetElementsByTagName("nomina12:Percepcion"))
                                    {
                                        //inicializa el objeto de Percepcion
                                        PercepcionEntity per = new PercepcionEntity();

                                        //recorre los atributos de Percepciones asignándoles valor
                                        foreach (XmlAttribute attsubPerc in nodesubPerc.Attributes)
                                        {
                                            switch (attsubPerc.Name)
                                            {
                                                case "Clave":

                                                    per.Clave = attsubPerc.Value;
                                                    break;
                                                case "Concepto":
                                                    per.Concepto
                                                        = attsubPerc.Value;
                                                    break;
                                                case "ImporteExento":
                                                    per.ImporteExento = Convert.ToDecimal(attsubPerc.Value);
                                                    break;
                                                case "ImporteGravado":
                                                    per.ImporteGravado = Convert.ToDecimal(attsubPerc.Value);
                                                    break;
                                                case "TipoPercepcion":
                                                    per.TipoPercepcion = attsubPerc.Value;
                                                    break;
                                            }
                                        }


                                        //total de Horas extras
                                        List<HorasExtraEntity> Horasext = new List<HorasExtraEntity>();

                                        // Only direct children named nomina12:HorasExtra are read,
                                        // and each one adds one entry. A Percepcion without them
                                        // gets an empty list, not null.
                                        foreach (XmlNode nodesHorasExtras in nodesubPerc.ChildNodes)
                                        {
                                            //Revisa si existe un nodo de hora extra asociado
                                            if (nodesHorasExtras.Name.ToString() == "nomina12:HorasExtra")
                                            {
                                                HorasExtraEntity hx = new HorasExtraEntity();
                                                foreach (XmlAttribute attsHorasExtras in nodesHorasExtras.Attributes)
                                                {
                                                    switch (attsHorasExtras.Name)
                                                    {
                                                        //atributos de Horas extras
                                                        case "TipoHoras":
                                                            hx.TipoHoras = attsHorasExtras.Value;
                                                            break;
                                                        case "Dias":
                                                            // Dias and HorasExtra go through Convert.ToInt32, so
                                                            // a non-integer value throws.
                                                            hx.Dias = Convert.ToInt32(attsHorasExtras.Value);
                                                            break;
                                                        case "HorasExtra":
                                                            hx.HorasExtra = Convert.ToInt32(attsHorasExtras.Value);
                                                            break;
                                                        case "ImportePagado":
                                                            hx.ImportePagado = Convert.ToDecimal(attsHorasExtras.Value);
                                                            break;

                                                    }
                                                }
                                                Horasext.Add(hx);
                                            }
                                        }
                                        per.HorasExtra = Horasext;

                                        // The child nodes are walked a second time to find
                                        // AccionesOTitulos. If several are present, the last one
                                        // is kept.
                                        foreach (XmlNode nodesAccionesTitulos in nodesubPerc.ChildNodes)
                                        {
                                            if (nodesAccionesTitulos.Name.ToString() == "nomina12:AccionesOTitulos")
                                            {
                                                AccionesOTitulosEntity at = new AccionesOTitulosEntity();

                                                foreach (XmlAttribute attsAccionesTitulos in nodesAccionesTitulos.Attributes)
                                                {
                                                    switch (attsAccionesTitulos.Name)
                                                    {
                                                        case "ValorMercado":
                                                            at.ValorMercado = Convert.ToDecimal(attsAccionesTitulos.Value);
                                                            break;
                                                        case "PrecioAlOtorgarse":
                                                            at.PrecioAlOtorgarse = Convert.ToDecimal(attsAccionesTitulos.Value);
                                                            break;

                                                    }
                                                }
                                                per.AccionesOTitulos = at;
                                            }
                                        }

                                        //almacenando el nodo de Percepciones al arreglo
                                        nom.Percepciones.Percepciones.Add(per);
                                    }

                                    //obtengo los hijos Jubilación / Pensión de percepciones
                                    foreach (XmlNode nodesJubilacion in cnodes.GetElementsByTagName("nomina12:JubilacionPensionRetiro"))
                                    {
                                        JubilacionPensionRetiroEntity jub = new JubilacionPensionRetiroEntity();

                                        foreach (XmlAttribute attsJubilacion in nodesJubilacion.Attributes)
                                        {
                                            switch (attsJubilacion.Name)
                                            {
                                                case "TotalUnaExhibicion":
                                                    jub.TotalUnaExhibicion = Convert.ToDecimal(attsJubilacion.Value);
                                                    break;
                                                case "TotalParcialidad":
                                                    jub.TotalParcialidad = Convert.ToDecimal(attsJubilacion.Value);
                                                    break;
                                                case "MontoDiario":
                                                    jub.MontoDiario = Convert.ToDecimal(attsJubilacion.Value);
                                                    break;
                                                case "IngresoAcumulable":
                                                    jub.IngresoAcumulable = Convert.ToDecimal(attsJubilacion.Value);
                                                    break;
                                                case "IngresoNoAcumulable":
                                                    jub.IngresoNoAcumulable = Convert.ToDecimal(attsJubilacion.Value);
                                                    break;
                                            }
                                        }
                                        nom.Percepciones.JubilacionPensionRetiro = jub;
                                    }
                                    // SeparacionIndemnizacion is read the same way. The last
                                    // element found wins, and NumAñosServicio must be an integer
                                    // string.
                                    foreach (XmlNode nodesSeparacionIndem in cnodes.GetElementsByTagName("nomina12:SeparacionIndemnizacion"))
                                    {
                                        SeparacionIndemnizacionEntity jub = new SeparacionIndemnizacionEntity();

                                        foreach (XmlAttribute attsSeparaIndem in nodesSeparacionIndem.Attributes)
                                        {
                                            switch (attsSeparaIndem.Name)
                                            {
                                                case "NumAñosServicio":
                                                    jub.NumAñosServicio = Convert.ToInt32(attsSeparaIndem.Value);
                                                    break;
                                                case "TotalPagado":
                                                    jub.TotalPagado = Convert.ToDecimal(attsSeparaIndem.Value);
                                                    break;
                                                case "UltimoSueldoMensOrd":
                                                    jub.UltimoSueldoMensOrd = Convert.ToDecimal(attsSeparaIndem.Value);
                                                    break;
                                                case "IngresoAcumulable":
                                                    jub.IngresoAcumulable = Convert.ToDecimal(attsSeparaIndem.Value);
                                                    break;
                                                case "IngresoNoAcumulable":
                                                    jub.IngresoNoAcumulable = Convert.ToDecimal(attsSeparaIndem.Value);
                                                    break;
                                            }
                                        }
                                        nom.Percepciones.SeparacionIndemnizacion = jub;
                                    }

                                }
                            }
                        }
                    }

                    // The returned entity combines DataSet-derived header fields with XML-derived
                    // Emisor, Receptor and Percepciones from the last matching nomina12:Nomina
                    // element.
                    return nom;
                }

                // Reached when Ds is null, lacks a Nomina table, or that table is empty. Callers
                // must handle a null result.
                return null;
            }
            catch (Exception ex)
            { throw new Exception(ex.Message + "\n" + ex.StackTrace); }
        }

        /// <summary>
        /// Returns date unchanged when it lies strictly between DateTime.MinValue and
        /// DateTime.MaxValue. Otherwise it returns the current local time. For example, an unset
        /// default(DateTime) equals MinValue and is replaced by DateTime.Now, and a date one tick
        /// after MinValue is kept.
        /// </summary>
        public DateTime ValidDate(DateTime date)
        {
            return (date > DateTime.MinValue && date < DateTime.MaxValue) ? date : DateTime.Now;
        }
        #endregion
    }
}
