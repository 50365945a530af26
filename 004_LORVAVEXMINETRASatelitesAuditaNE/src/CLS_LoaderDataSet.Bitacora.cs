/*
 * Turns one imported CFDI into rows of a shared DataSet: fuel account statement rows, a log row in
 * gBitacora, and a summary row in ResumeImport. It also builds a payroll 1.2 entity from the
 * DataSet's payroll tables and the comprobante's XML complement. The origin of a comprobante
 * ("Clientes", "Proveedores" or "Recibos de Nómina") comes from comparing the emitter and receiver
 * RFCs with LoaderSettings.RFCCompany and the _CompConInfos list. Every writer links to the
 * current comprobante through the last row of gMaestra, so that row must be added before the fuel
 * statement and log rows are written.
 */
using CFDLib.Entities.Complementos.Nomina12;
using CFDlibSerializer.Entities.Cfd32;
using CFDlibSerializer.Entities.Cfd33;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CN_BAL;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.DataAccessLayer.CN_DAL;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.DTO;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.EVRERA.CORE;
using LORVAVEX.EVRERA.GLOBAL;
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Xml;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion
{

    public class CLS_LoaderDataSet
    {

        /// <summary>
        /// DataSet that every loader method writes into. Tables are looked up by name, so gMaestra,
        /// gBitacora, ResumeImport and EstadoDeCuentaCombustible must already exist in it, or the
        /// indexer yields null and the first column access throws.
        /// </summary>
        private DataSet data;
        public string XmlContent { get; set; }
        /// <summary>
        /// Cached groupings. Whenever this list is non-null, GetAgrupacionId searches only this
        /// list and does not call the business layer.
        /// </summary>
        private List<CLS_AgrupacionesInfo> _Agrupaciones;
        /// <summary>
        /// Business-layer source that GetAgrupacionId falls back to, but only while _Agrupaciones
        /// is null.
        /// </summary>
        private CLS_AgrupacionesSAT_BAL _AgrupacionesSAT_BAL;
        /// <summary>
        /// Supplies RFCCompany for the origin checks and SolicitudId for each log row.
        /// </summary>
        public CLS_LoaderSettings LoaderSettings { get; set; }
        /// <summary>
        /// Extra RFCs, besides RFCCompany, that IsFacturak and IsValidaNet accept as this company's
        /// own.
        /// </summary>
        private List<CLS_CompConInfo> _CompConInfos;
        /// <summary>
        /// When a file fails, ResumeImport records this value as the file's UUID, because no
        /// gMaestra row is linked to it.
        /// </summary>
        string UUIDActive = "";

        #region "Cargar Estado de Cuenta Combustible"
        /// <summary>
        /// Reads the XmlContent parameter, not the property of the same name, and appends one
        /// EstadoDeCuentaCombustible row per statement node found.
        /// </summary>
        private void CargarEstadoDeCuentaCombustible(DataSet data, string XmlContent)
        {
            XmlDocument doc = new XmlDocument();
            // The XML is loaded before the try block, so a parse error reaches the caller straight
            // from LoadXml.
            doc.LoadXml(XmlContent);


            try
            {
                XmlNodeList Node = null;
                // GetElementsByTagName matches the qualified name literally. The ecc12 prefix is
                // tried first, and ecc11 is tried only when ecc12 finds nothing. A document that
                // uses any other prefix yields zero nodes and adds no rows.
                Node = doc.GetElementsByTagName("ecc12:EstadoDeCuentaCombustible");
                if (Node.Count == 0)
                {
                    Node = doc.GetElementsByTagName("ecc11:EstadoDeCuentaCombustible");
                }

                foreach (XmlNode node in Node)
                {

                    // The key comes from the current row count. With 3 rows already present, both
                    // CVE_ENC and NUM_DOC become 4. The numbers stay unique only while rows are
                    // appended and never removed.
                    var Maxcve_enc = data.Tables["EstadoDeCuentaCombustible"].Rows.Count;


                    var row = data.Tables["EstadoDeCuentaCombustible"].NewRow();
                    row["CVE_ENC"] = Maxcve_enc + 1;
                    row["CVE_BLOQ"] = DBNull.Value;
                    row["NUM_DOC"] = Maxcve_enc + 1;
                    row["FHA_ALTA"] = DateTime.Now;
                    row["FHA_CAMBIO"] = DBNull.Value;
                    row["USUARIO"] = gUsuario.Login;
                    row["ULTIMOUSR"] = DBNull.Value;
                    row["ACTUALIZADO"] = DBNull.Value;
                    row["NUMDOCPADRE"] = 0;
                    row["BLQPADRE"] = 0;
                    row["CONT_ENC"] = 1;



                    foreach (System.Xml.XmlAttribute item in node.Attributes)
                    {
                        // Attribute names are lower-cased before matching, so "Total" and "total"
                        // both hit the same case. Attributes that match no case are ignored.
                        switch (item.Name.ToLower())
                        {
                            case "tipooperacion":
                                row["TipoOperacion"] = item.Value;
                                break;
                            case "numerodecuenta":
                                row["NumeroDeCuenta"] = item.Value;
                                break;
                            case "subtotal":
                                row["SubTotal"] = Convert.ToDouble(item.Value);
                                break;
                            case "total":
                                // The UUID is taken from the last gMaestra row. With 5 rows that
                                // is index 4, so the master row for this comprobante must be added
                                // first. An empty gMaestra gives index -1 and throws. A node with
                                // no Total attribute leaves UUID unset.
                                var Maxcve_encgmaestra = data.Tables["gMaestra"].Rows.Count;
                                row["Total"] = Convert.ToDouble(item.Value);
                                row["UUID"] = data.Tables["gMaestra"].Rows[Maxcve_encgmaestra - 1]["UUID"].ToString();
                                break;
                            default:
                                break;
                        }
                    }

                    // The row is added only after all its attributes are applied. An exception
                    // partway through the loop leaves no partial row in the table.
                    row.Table.Rows.Add(row);

                }
            }
            catch (Exception ex)
            {
                // The bare throw passes the original exception on with its stack trace intact.
                throw;
            }

        }
        #endregion

        /// <summary>
        /// Writes one gBitacora row and one ResumeImport row for a file. An empty or null
        /// ErrorMssgCFDI means success, and then both rows link to the last gMaestra row. Otherwise
        /// both rows carry the error message.
        /// </summary>
        private void Load_gBitacora(string XmlFilePath, string ErrorMssgCFDI)
        {
            try
            {
                var origenValue = "Desconocido";
                var uuidCFDI = string.Empty;
                var idgMaestra = 0;
                // The most recent gMaestra row is taken to be this file's. When gMaestra is empty,
                // the origin stays "Desconocido", the UUID stays empty and the id stays 0.
                int Maxcve_enc = data.Tables["gMaestra"].Rows.Count;
                if (Maxcve_enc > 0)
                {
                    uuidCFDI = data.Tables["gMaestra"].Rows[Maxcve_enc - 1]["UUID"].ToString();

                    // Keeps the first 36 characters, which is the length of a hyphenated UUID. A
                    // stored value shorter than 36 characters makes Substring throw
                    // ArgumentOutOfRangeException.
                    uuidCFDI = uuidCFDI.Substring(0, 36);

                    // Filters gMaestra on the trimmed UUID. The first row of the filtered copy
                    // supplies NUM_DOC as the id and the stored Origen. Rows[0] throws when
                    // nothing matches.
                    DataView view = new DataView(data.Tables["gMaestra"], string.Format("UUID='{0}'", uuidCFDI)
                        , "UUID", DataViewRowState.CurrentRows);
                    idgMaestra = Convert.ToInt32(view.ToTable().Rows[0]["NUM_DOC"]);
                    origenValue = view.ToTable().Rows[0]["Origen"].ToString();
                }

                // The log number is the row count plus one, so 2 existing log rows give NUM_DOC 3.
                Int64 maxDocNum = data.Tables["gBitacora"].Rows.Count + 1;
                DataRow gBitacoraRow = data.Tables["gBitacora"].NewRow();

                gBitacoraRow["CVE_ENC"] = 0;
                gBitacoraRow["CVE_BLOQ"] = DBNull.Value;
                gBitacoraRow["NUM_DOC"] = maxDocNum;
                gBitacoraRow["FHA_ALTA"] = DateTime.Now;
                gBitacoraRow["FHA_CAMBIO"] = DBNull.Value;
                gBitacoraRow["USUARIO"] = gUsuario.Login;
                gBitacoraRow["ULTIMOUSR"] = DBNull.Value;
                gBitacoraRow["ACTUALIZADO"] = DBNull.Value;
                gBitacoraRow["NUMDOCPADRE"] = 0;
                gBitacoraRow["BLQPADRE"] = 0;
                gBitacoraRow["CONT_ENC"] = 1;
                gBitacoraRow["gUsuario"] = gUsuario.Login;

                gBitacoraRow["FileName"] = Path.GetFileName(XmlFilePath);
                gBitacoraRow["FullFileName"] = XmlFilePath;
                // On failure, Origen and IdgMaestra are not assigned and keep the column defaults.
                if (string.IsNullOrEmpty(ErrorMssgCFDI))
                    gBitacoraRow["Origen"] = origenValue;
                gBitacoraRow["Message"] = string.IsNullOrEmpty(ErrorMssgCFDI) ? "OK" : ErrorMssgCFDI;
                // Stores the name without its folder or extension, so "C:\in\a.xml" gives "a",
                // while FileName above gives "a.xml".
                gBitacoraRow["XML"] = Path.GetFileNameWithoutExtension(XmlFilePath);
                gBitacoraRow["Evento"] = "Importación";
                gBitacoraRow["FechaImportacion"] = DateTime.Now;
                gBitacoraRow["FechaDeEvento"] = DateTime.Now;
                if (string.IsNullOrEmpty(ErrorMssgCFDI))
                    gBitacoraRow["IdgMaestra"] = idgMaestra;
                gBitacoraRow["SolicitudId"] = LoaderSettings.SolicitudId;

                gBitacoraRow.Table.Rows.Add(gBitacoraRow);

                var row = data.Tables["ResumeImport"].NewRow();
                // On failure the summary uses UUIDActive and id 0, because no gMaestra row is tied
                // to the file.
                row["UUID"] = string.IsNullOrEmpty(ErrorMssgCFDI) ? uuidCFDI : UUIDActive;
                row["IdMaestra"] = string.IsNullOrEmpty(ErrorMssgCFDI) ? idgMaestra : 0;
                row["Resultado"] = string.IsNullOrEmpty(ErrorMssgCFDI) ? "OK" : ErrorMssgCFDI;
                row["FileName"] = Path.GetFileName(XmlFilePath);
                row.Table.Rows.Add(row);
            }
            catch (Exception ex)
            {
                // Callers receive a plain Exception that carries only the original message.
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Adapter for the 3.2 model, whose RFC properties are lower-case. It feeds the same
        /// GetOrigen as the 3.3 and 4.0 adapters below.
        /// </summary>
        private string GetOrigen_32(CFDlibSerializer.Entities.Cfd32.Comprobante comprobante, DataSet xmlDataSet)
        {
            return GetOrigen(comprobante.Emisor.rfc, comprobante.Receptor.rfc, xmlDataSet);
        }

        private string GetOrigen_33(CFDlibSerializer.Entities.Cfd33.Comprobante comprobante, DataSet xmlDataSet)
        {
            return GetOrigen(comprobante.Emisor.Rfc, comprobante.Receptor.Rfc, xmlDataSet);
        }

        private string GetOrigen_40(CFDlibSerializer.Entities.Cfd40.Comprobante comprobante, DataSet xmlDataSet)
        {
            return GetOrigen(comprobante.Emisor.Rfc, comprobante.Receptor.Rfc, xmlDataSet);
        }

        /// <summary>
        /// Classifies a comprobante. A payroll comprobante (with Nomina rows) that involves the
        /// company on either side gives "Recibos de Nómina". Otherwise a company emitter gives
        /// "Clientes", and a company receiver alone gives "Proveedores". When both sides match the
        /// company, "Clientes" wins. When neither side matches, an exception is thrown. A null RFC
        /// throws on Trim.
        /// </summary>
        private string GetOrigen(string rfcEmisor, string rfcReceptor, DataSet xmlDataSet)
        {
            try
            {
                bool isFacturak = IsFacturak(rfcEmisor.Trim());
                bool isValidaNet = IsValidaNet(rfcReceptor.Trim());

                if (isFacturak || isValidaNet)
                {
                    // Payroll is checked first, so a payroll receipt emitted by the company is
                    // never labelled "Clientes".
                    if (xmlDataSet != null && xmlDataSet.Tables.Contains("Nomina") && xmlDataSet.Tables["Nomina"].Rows.Count > 0)
                        return "Recibos de Nómina";
                }
                if (isFacturak)
                    return "Clientes";
                if (isValidaNet)
                    return "Proveedores";
                else
                    throw new Exception("Este comprobante no fue emitido por, ni para esta empresa");
            }
            catch (Exception ex)
            {
                // Rethrows the same exception object, and its stack trace restarts at this line.
                throw ex;
            }
        }

        /// <summary>
        /// True when the trimmed emitter RFC equals a trimmed RFC in _CompConInfos, or RFCCompany.
        /// Both comparisons are case-sensitive. string.Compare returning 0 means equal under the
        /// current culture.
        /// </summary>
        private bool IsFacturak(string rfcEmisor)
        {            
            if (_CompConInfos != null && _CompConInfos.Count > 0)
            {
                var item = _CompConInfos.Find(x => x.RFC.Trim() == rfcEmisor.Trim());
                if (item != null) return true;
            }
            return string.Compare(LoaderSettings.RFCCompany.Trim(), rfcEmisor.Trim()) == 0;
        }

        private bool IsValidaNet(string rfcReceptor)
        {
            // Only null is checked here, but Find on an empty list returns null, so the result
            // matches IsFacturak's extra Count check.
            if (_CompConInfos != null)
            {
                var item = _CompConInfos.Find(x => x.RFC.Trim() == rfcReceptor.Trim());
                if (item != null) return true;
            }
            return string.Compare(LoaderSettings.RFCCompany.Trim(), rfcReceptor.Trim()) == 0;
        }        

        /// <summary>
        /// Returns the Id of the "Sin clasificar" grouping for the given origin and comprobante
        /// type, or 0 when there is none. Matching uses exact, case-sensitive string equality.
        /// </summary>
        private int GetAgrupacionId(string origen, string tipoComprobante)
        {
            if (_Agrupaciones != null)
            {
                var itemSinClasificar = _Agrupaciones.Find(x =>
                x.Origen == origen
                && x.TipoComprobante == tipoComprobante
                && x.Nombre == "Sin clasificar");
                // A miss in a non-null cache returns 0 at once. The business layer is not tried as
                // a second source.
                return itemSinClasificar != null ? itemSinClasificar.Id : 0;
            }
            var p = _AgrupacionesSAT_BAL.GetAgrupacionSinClasificar(origen, tipoComprobante);
            return p != null ? p.Id : 0;
        }
 

        /// <summary>
        /// Builds the payroll entity from two sources. The header, deductions, incapacities and
        /// other payments come from DataSet tables named after the XML elements. Emisor, Receptor
        /// and perceptions come from nomina12:Nomina elements in the 4.0 complement. It returns
        /// null when Ds has no Nomina rows. Any failure is rethrown as a new Exception whose
        /// message includes the original stack trace as text.
        /// </summary>
        private CFDLib.Entities.Complementos.Nomina12.NominaEntity CreateNomina12Object4_0(DataSet Ds, CFDlibSerializer.Entities.Cfd40.Comprobante Comprobante)
        {
            try
            {
                CFDLib.Entities.Complementos.Nomina12.NominaEntity _nomina = new CFDLib.Entities.Complementos.Nomina12.NominaEntity();

                if (Ds != null && Ds.Tables.Contains("Nomina") && Ds.Tables["Nomina"].Rows.Count > 0)
                {
                    var nominaEntity = _nomina;
                    // Each field is read only when its column exists, so optional attributes
                    // missing from the XML keep their defaults. Only Rows[0] is read, so one
                    // payroll node per DataSet is assumed.
                    if (Ds.Tables["Nomina"].Columns.Contains("Version")) nominaEntity.Version = Ds.Tables["Nomina"].Rows[0]["Version"].ToString();
                    if (Ds.Tables["Nomina"].Columns.Contains("TipoNomina")) nominaEntity.TipoNomina = Ds.Tables["Nomina"].Rows[0]["TipoNomina"].ToString();
                    // Values go through ToString before decimal.Parse. A DBNull cell becomes ""
                    // and throws FormatException. Parsing uses the current culture.
                    if (Ds.Tables["Nomina"].Columns.Contains("TotalPercepciones")) nominaEntity.TotalPercepciones = decimal.Parse(Ds.Tables["Nomina"].Rows[0]["TotalPercepciones"].ToString());
                    if (Ds.Tables["Nomina"].Columns.Contains("TotalDeducciones")) nominaEntity.TotalDeducciones = decimal.Parse(Ds.Tables["Nomina"].Rows[0]["TotalDeducciones"].ToString());
                    if (Ds.Tables["Nomina"].Columns.Contains("TotalOtrosPagos")) nominaEntity.TotalOtrosPagos = decimal.Parse(Ds.Tables["Nomina"].Rows[0]["TotalOtrosPagos"].ToString());
                    if (Ds.Tables["Nomina"].Columns.Contains("NumDiasPagados")) nominaEntity.NumDiasPagados = decimal.Parse(Ds.Tables["Nomina"].Rows[0]["NumDiasPagados"].ToString());
                    // DateTime.Parse uses the current culture to read the date text.
                    if (Ds.Tables["Nomina"].Columns.Contains("FechaInicialPago")) nominaEntity.FechaInicialPago = DateTime.Parse(Ds.Tables["Nomina"].Rows[0]["FechaInicialPago"].ToString());
                    if (Ds.Tables["Nomina"].Columns.Contains("FechaFinalPago")) nominaEntity.FechaFinalPago = DateTime.Parse(Ds.Tables["Nomina"].Rows[0]["FechaFinalPago"].ToString());
                    if (Ds.Tables["Nomina"].Columns.Contains("FechaPago")) nominaEntity.FechaPago = DateTime.Parse(Ds.Tables["Nomina"].Rows[0]["FechaPago"].ToString());
                    // A Deducciones container is read only when it has rows. Its Deduccion items
                    // are then required.
                    if (Ds.Tables.Contains("Deducciones") && Ds.Tables["Deducciones"].Rows.Count > 0)
                    {
                        nominaEntity.Deducciones = new CFDLib.Entities.Complementos.Nomina12.DeduccionesEntity();
                        if (Ds.Tables["Deducciones"].Columns.Contains("TotalImpuestosRetenidos")) nominaEntity.Deducciones.TotalImpuestosRetenidos = decimal.Parse(Ds.Tables["Deducciones"].Rows[0]["TotalImpuestosRetenidos"].ToString());
                        if (Ds.Tables["Deducciones"].Columns.Contains("TotalOtrasDeducciones")) nominaEntity.Deducciones.TotalOtrasDeducciones = decimal.Parse(Ds.Tables["Deducciones"].Rows[0]["TotalOtrasDeducciones"].ToString());
                        if (Ds.Tables.Contains("Deduccion") && Ds.Tables["Deduccion"].Rows.Count > 0)
                        {
                            nominaEntity.Deducciones.Deducciones = new List<CFDLib.Entities.Complementos.Nomina12.DeduccionEntity>();
                            foreach (DataRow Deduccion in Ds.Tables["Deduccion"].Rows)
                            {
                                CFDLib.Entities.Complementos.Nomina12.DeduccionEntity _deduccion = new CFDLib.Entities.Complementos.Nomina12.DeduccionEntity();
                                if (Ds.Tables["Deduccion"].Columns.Contains("Clave")) _deduccion.Clave = Deduccion["Clave"].ToString();
                                if (Ds.Tables["Deduccion"].Columns.Contains("Concepto")) _deduccion.Concepto = Deduccion["Concepto"].ToString();
                                if (Ds.Tables["Deduccion"].Columns.Contains("Importe")) _deduccion.Importe = decimal.Parse(Deduccion["Importe"].ToString());
                                if (Ds.Tables["Deduccion"].Columns.Contains("TipoDeduccion")) _deduccion.TipoDeduccion = Deduccion["TipoDeduccion"].ToString();
                                nominaEntity.Deducciones.Deducciones.Add(_deduccion);
                            }
                        }
                        else
                        {
                            // A Deducciones node without Deduccion rows fails the whole payroll
                            // build with this message.
                            throw new Exception("Este archivo no tiene nodo deduccion.");
                        }
                    }
                    // Incapacities are read only when both the container table and item rows
                    // exist. Without them, the list stays unset.
                    if (Ds.Tables.Contains("Incapacidades") && Ds.Tables.Contains("Incapacidad") && Ds.Tables["Incapacidad"].Rows.Count > 0)
                    {
                        nominaEntity.Incapacidades = new List<CFDLib.Entities.Complementos.Nomina12.IncapacidadEntity>();
                        foreach (DataRow Incapacidad in Ds.Tables["Incapacidad"].Rows)
                        {
                            CFDLib.Entities.Complementos.Nomina12.IncapacidadEntity _incapacidad = new CFDLib.Entities.Complementos.Nomina12.IncapacidadEntity();
                            if (Ds.Tables["Incapacidad"].Columns.Contains("ImporteMonetario")) _incapacidad.ImporteMonetario = decimal.Parse(Incapacidad["ImporteMonetario"].ToString());
                            // Parsed as decimal and then cast, so "3.0" gives 3 and "2.7" is
                            // truncated to 2.
                            if (Ds.Tables["Incapacidad"].Columns.Contains("DiasIncapacidad")) _incapacidad.DiasIncapacidad = (int)decimal.Parse(Incapacidad["DiasIncapacidad"].ToString().Trim());
                            if (Ds.Tables["Incapacidad"].Columns.Contains("TipoIncapacidad")) _incapacidad.TipoIncapacidad = Incapacidad["TipoIncapacidad"].ToString();
                            nominaEntity.Incapacidades.Add(_incapacidad);
                        }
                    }
                    // Every OtroPago row in the DataSet becomes one entry, in table order.
                    if (Ds.Tables.Contains("OtrosPagos") && Ds.Tables.Contains("OtroPago") && Ds.Tables["OtroPago"].Rows.Count > 0)
                    {
                        nominaEntity.OtrosPagos = new List<CFDLib.Entities.Complementos.Nomina12.OtroPagoEntity>();
                        foreach (DataRow OtroPago in Ds.Tables["OtroPago"].Rows)
                        {
                            CFDLib.Entities.Complementos.Nomina12.OtroPagoEntity _OtroPago = new CFDLib.Entities.Complementos.Nomina12.OtroPagoEntity();
                            if (Ds.Tables["OtroPago"].Columns.Contains("TipoOtroPago")) _OtroPago.TipoOtroPago = OtroPago["TipoOtroPago"].ToString();
                            if (Ds.Tables["OtroPago"].Columns.Contains("Clave")) _OtroPago.Clave = OtroPago["Clave"].ToString();
                            if (Ds.Tables["OtroPago"].Columns.Contains("Concepto")) _OtroPago.Concepto = OtroPago["Concepto"].ToString();
                            if (Ds.Tables["OtroPago"].Columns.Contains("Importe")) _OtroPago.Importe = decimal.Parse(OtroPago["Importe"].ToString());
                            if (Ds.Tables.Contains("SubsidioAlEmpleo"))
                            {
                                // Only the subsidy rows nested under this OtroPago in the XML are
                                // read. The same holds for CompensacionSaldosAFavor below.
                                foreach (DataRow Subsidio in OtroPago.GetChildRows("OtroPago_SubsidioAlEmpleo"))
                                {
                                    CFDLib.Entities.Complementos.Nomina12.SubsidioAlEmpleoEntity _Subsidio = new SubsidioAlEmpleoEntity();
                                    if (Ds.Tables["SubsidioAlEmpleo"].Columns.Contains("SubsidioCausado")) _Subsidio.SubsidioCausado = decimal.Parse(Subsidio["SubsidioCausado"].ToString());
                                    // If several subsidy rows hang under one OtroPago, each
                                    // overwrites the last, so only the final one is kept.
                                    _OtroPago.SubsidioAlEmpleo = _Subsidio;
                                }
                            }
                            if (Ds.Tables.Contains("CompensacionSaldosAFavor"))
                            {
                                foreach (DataRow CompensacionSaldosAFavor in OtroPago.GetChildRows("OtroPago_CompensacionSaldosAFavor"))
                                {
                                    CFDLib.Entities.Complementos.Nomina12.CompensacionSaldosAFavorEntity _CompensacionSaldosAFavor = new CompensacionSaldosAFavorEntity();
                                    if (Ds.Tables["CompensacionSaldosAFavor"].Columns.Contains("SaldoAFavor")) _CompensacionSaldosAFavor.SaldoAFavor = decimal.Parse(CompensacionSaldosAFavor["SaldoAFavor"].ToString());
                                    // The year must be plain integer text for int.Parse, and each
                                    // compensation row overwrites the previous one, as with the
                                    // subsidy above.
                                    if (Ds.Tables["CompensacionSaldosAFavor"].Columns.Contains("Año")) _CompensacionSaldosAFavor.Año = int.Parse(CompensacionSaldosAFavor["Año"].ToString());
                                    if (Ds.Tables["CompensacionSaldosAFavor"].Columns.Contains("RemanenteSalFav")) _CompensacionSaldosAFavor.RemanenteSalFav = decimal.Parse(CompensacionSaldosAFavor["RemanenteSalFav"].ToString());
                                    _OtroPago.CompensacionSaldosAFavor = _CompensacionSaldosAFavor;
                                }
                            }
                            // _nomina and nominaEntity are the same object, so this adds to the
                            // list created before the loop.
                            _nomina.OtrosPagos.Add(_OtroPago);
                        }
                    }

                    // Only elements named exactly "nomina12:Nomina" are read. Other complements in
                    // Any are skipped.
                    if (Comprobante.Complemento.Any != null && Comprobante.Complemento.Any.Length > 0)
                    {
                        foreach (XmlElement element in Comprobante.Complemento.Any)
                        {
                            if (element.Name == "nomina12:Nomina")
                            {
                                // Emisor
                                if (element.GetElementsByTagName("nomina12:Emisor").Count != 0)
                                {
                                    _nomina.Emisor = new EmisorEntity();
                                    XmlNode Emisor = element.GetElementsByTagName("nomina12:Emisor").Item(0);
                                    // The Emisor node's outer XML is re-read into its own DataSet.
                                    // Its attributes become columns of Tables[0], and its child
                                    // elements become extra tables.
                                    XmlTextReader xmlEsnParseador = new XmlTextReader(Emisor.OuterXml, XmlNodeType.Element, null);
                                    DataSet xmlEmisor = new DataSet();
                                    xmlEmisor.ReadXml(xmlEsnParseador);

                                    if (xmlEmisor.Tables.Count > 0)
                                    {
                                        DataTable _Emisor = new DataTable();
                                        _Emisor = xmlEmisor.Tables[0];
                                        // Each row overwrites the same Emisor fields, so with
                                        // several rows the last one's values remain.
                                        foreach (DataRow Emisora in _Emisor.Rows)
                                        {
                                            if (_Emisor.Columns.Contains("RfcPatronOrigen")) _nomina.Emisor.RfcPatronOrigen = Emisora["RfcPatronOrigen"].ToString();
                                            if (_Emisor.Columns.Contains("Curp")) _nomina.Emisor.Curp = Emisora["Curp"].ToString();
                                            if (_Emisor.Columns.Contains("RegistroPatronal")) _nomina.Emisor.RegistroPatronal = Emisora["RegistroPatronal"].ToString();
                                        }
                                    }
                                    // EntidadSNCF ends up as a separate table. Only the last row
                                    // is kept, because each pass replaces the object.
                                    if (xmlEmisor.Tables.Contains("EntidadSNCF"))
                                    {
                                        nominaEntity.Emisor.EntidadSNCF = new EntidadSNCFEntity();
                                        foreach (DataRow EntidadSNCF in xmlEmisor.Tables["EntidadSNCF"].Rows)
                                        {
                                            CFDLib.Entities.Complementos.Nomina12.EntidadSNCFEntity _EntidadSNCF = new CFDLib.Entities.Complementos.Nomina12.EntidadSNCFEntity();
                                            if (xmlEmisor.Tables["EntidadSNCF"].Columns.Contains("OrigenRecurso")) _EntidadSNCF.OrigenRecurso = EntidadSNCF["OrigenRecurso"].ToString();
                                            if (xmlEmisor.Tables["EntidadSNCF"].Columns.Contains("MontoRecursoPropio")) _EntidadSNCF.MontoRecursoPropio = decimal.Parse(EntidadSNCF["MontoRecursoPropio"].ToString());
                                            nominaEntity.Emisor.EntidadSNCF = _EntidadSNCF;
                                        }
                                    }
                                }

                                //Receptor
                                if (element.GetElementsByTagName("nomina12:Receptor").Count != 0)
                                {
                                    _nomina.Receptor = new ReceptorEntity();
                                    XmlNode Receptor = element.GetElementsByTagName("nomina12:Receptor").Item(0);
                                    // Same re-read as Emisor. Here Tables[0] is used without first
                                    // checking the table count.
                                    XmlTextReader xmlEsnParseador = new XmlTextReader(Receptor.OuterXml, XmlNodeType.Element, null);
                                    DataSet xmlReceptor = new DataSet();
                                    xmlReceptor.ReadXml(xmlEsnParseador);

                                    DataTable _Receptor = new DataTable();
                                    _Receptor = xmlReceptor.Tables[0];
                                    foreach (DataRow Receptora in _Receptor.Rows)
                                    {
                                        if (_Receptor.Columns.Contains("ClaveEntFed")) _nomina.Receptor.ClaveEntFed = Receptora["ClaveEntFed"].ToString();
                                        // The salary fields use decimal.Parse, so a present but
                                        // non-numeric value fails the whole build. Antigüedad and
                                        // the other codes are kept as text.
                                        if (_Receptor.Columns.Contains("SalarioDiarioIntegrado")) _nomina.Receptor.SalarioDiarioIntegrado = decimal.Parse(Receptora["SalarioDiarioIntegrado"].ToString());
                                        if (_Receptor.Columns.Contains("SalarioBaseCotApor")) _nomina.Receptor.SalarioBaseCotApor = decimal.Parse(Receptora["SalarioBaseCotApor"].ToString());
                                        if (_Receptor.Columns.Contains("Banco")) _nomina.Receptor.Banco = Receptora["Banco"].ToString();
                                        if (_Receptor.Columns.Contains("PeriodicidadPago")) _nomina.Receptor.PeriodicidadPago = Receptora["PeriodicidadPago"].ToString();
                                        if (_Receptor.Columns.Contains("RiesgoPuesto")) _nomina.Receptor.RiesgoPuesto = Receptora["RiesgoPuesto"].ToString();
                                        if (_Receptor.Columns.Contains("Puesto")) _nomina.Receptor.Puesto = Receptora["Puesto"].ToString();
                                        if (_Receptor.Columns.Contains("Departamento")) _nomina.Receptor.Departamento = Receptora["Departamento"].ToString();
                                        if (_Receptor.Columns.Contains("NumEmpleado")) _nomina.Receptor.NumEmpleado = Receptora["NumEmpleado"].ToString();
                                        if (_Receptor.Columns.Contains("TipoRegimen")) _nomina.Receptor.TipoRegimen = Receptora["TipoRegimen"].ToString();
                                        if (_Receptor.Columns.Contains("TipoJornada")) _nomina.Receptor.TipoJornada = Receptora["TipoJornada"].ToString();
                                        if (_Receptor.Columns.Contains("Sindicalizado")) _nomina.Receptor.Sindicalizado = Receptora["Sindicalizado"].ToString();
                                        if (_Receptor.Columns.Contains("TipoContrato")) _nomina.Receptor.TipoContrato = Receptora["TipoContrato"].ToString();
                                        if (_Receptor.Columns.Contains("Antigüedad")) _nomina.Receptor.Antigüedad = Receptora["Antigüedad"].ToString();
                                        if (_Receptor.Columns.Contains("FechaInicioRelLaboral")) _nomina.Receptor.FechaInicioRelLaboral = DateTime.Parse(Receptora["FechaInicioRelLaboral"].ToString());
                                        if (_Receptor.Columns.Contains("NumSeguridadSocial")) _nomina.Receptor.NumSeguridadSocial = Receptora["NumSeguridadSocial"].ToString();
                                        if (_Receptor.Columns.Contains("Curp")) _nomina.Receptor.Curp = Receptora["Curp"].ToString();
                                        if (_Receptor.Columns.Contains("CuentaBancaria")) _nomina.Receptor.CuentaBancaria = Receptora["CuentaBancaria"].ToString();
                                    }
                                    // Unlike EntidadSNCF, every SubContratacion row is kept,
                                    // accumulated in a list.
                                    if (xmlReceptor.Tables.Contains("SubContratacion"))
                                    {
                                        nominaEntity.Receptor.SubContrataciones = new List<CFDLib.Entities.Complementos.Nomina12.SubContratacionEntity>();
                                        foreach (DataRow Subcontratacion in xmlReceptor.Tables["SubContratacion"].Rows)
                                        {
                                            CFDLib.Entities.Complementos.Nomina12.SubContratacionEntity _Subcontratacion = new SubContratacionEntity();
                                            if (xmlReceptor.Tables["SubContratacion"].Columns.Contains("RfcLabora")) _Subcontratacion.RfcLabora = Subcontratacion["RfcLabora"].ToString();
                                            if (xmlReceptor.Tables["SubContratacion"].Columns.Contains("PorcentajeTiempo")) _Subcontratacion.PorcentajeTiempo = decimal.Parse(Subcontratacion["PorcentajeTiempo"].ToString());
                                            nominaEntity.Receptor.SubContrataciones.Add(_Subcontratacion);
                                        }
                                    }
                                }

                                // Percepciones
                                if (element.GetElementsByTagName("nomina12:Percepciones").Count != 0)
                                {
                                    _nomina.Percepciones = new PercepcionesEntity();
                                    XmlNode Percepciones = element.GetElementsByTagName("nomina12:Percepciones").Item(0);
                                    // Attribute names are matched case-sensitively here, unlike
                                    // the lower-cased switch in the fuel statement loader. Unknown
                                    // attributes are ignored.
                                    foreach (XmlAttribute atPercepciones in Percepciones.Attributes)
                                    {
                                        switch (atPercepciones.Name)
                                        {
                                            case "TotalExento": _nomina.Percepciones.TotalExento = Convert.ToDecimal(atPercepciones.Value); break;
                                            case "TotalGravado": _nomina.Percepciones.TotalGravado = Convert.ToDecimal(atPercepciones.Value); break;
                                            case "TotalSueldos": _nomina.Percepciones.TotalSueldos = Convert.ToDecimal(atPercepciones.Value); break;
                                        }
                                    }
                                    _nomina.Percepciones.Percepciones = new List<CFDLib.Entities.Complementos.Nomina12.PercepcionEntity>();
                                    // GetElementsByTagName searches all descendants of the Nomina
                                    // element, so every Percepcion is collected in document order.
                                    foreach (XmlNode nPercepcion in element.GetElementsByTagName("nomina12:Percepcion"))
                                    {
                                        CFDLib.Entities.Complementos.Nomina12.PercepcionEntity percepcionEntity = new CFDLib.Entities.Complementos.Nomina12.PercepcionEntity();
                                        foreach (XmlAttribute attr in nPercepcion.Attributes)
                                        {
                                            switch (attr.Name)
                                            {
                                                case "Clave": percepcionEntity.Clave = attr.Value; break;
                                                case "Concepto": percepcionEntity.Concepto = attr.Value; break;
                                                case "ImporteExento": percepcionEntity.ImporteExento = Convert.ToDecimal(attr.Value); break;
                                                case "ImporteGravado": percepcionEntity.ImporteGravado = Convert.ToDecimal(attr.Value); break;
                                                case "TipoPercepcion": percepcionEntity.TipoPercepcion = attr.Value; break;
                                            }
                                        }
                                        // A fresh list is made for each perception. A perception
                                        // without HorasExtra children gets an empty list, not
                                        // null.
                                        var _HorasExtra = new List<CFDLib.Entities.Complementos.Nomina12.HorasExtraEntity>();

                                        foreach (XmlNode nPercepciones in nPercepcion.ChildNodes)
                                        {
                                            if (nPercepciones.Name.ToString() == "nomina12:HorasExtra")
                                            {
                                                CFDLib.Entities.Complementos.Nomina12.HorasExtraEntity _HorasExtraEntity = new CFDLib.Entities.Complementos.Nomina12.HorasExtraEntity();

                                                foreach (XmlAttribute attr in nPercepciones.Attributes)
                                                {
                                                    switch (attr.Name)
                                                    {
                                                        case "TipoHoras": _HorasExtraEntity.TipoHoras = attr.Value; break;
                                                        // Convert.ToInt32 rejects decimal text such as "2.0"
                                                        // with a FormatException.
                                                        case "Dias": _HorasExtraEntity.Dias = Convert.ToInt32(attr.Value); break;
                                                        case "HorasExtra": _HorasExtraEntity.HorasExtra = Convert.ToInt32(attr.Value); break;
                                                        case "ImportePagado": _HorasExtraEntity.ImportePagado = Convert.ToDecimal(attr.Value); break;
                                                    }
                                                }
                                                _HorasExtra.Add(_HorasExtraEntity);
                                            }

                                        }
                                        percepcionEntity.HorasExtra = _HorasExtra;

                                        // A second pass over the same children looks for
                                        // AccionesOTitulos. When several appear, the last one is
                                        // kept.
                                        foreach (XmlNode nPercepciones in nPercepcion.ChildNodes)
                                        {
                                            if (nPercepciones.Name.ToString() == "nomina12:AccionesOTitulos")
                                            {
                                                CFDLib.Entities.Complementos.Nomina12.AccionesOTitulosEntity _Ades = new CFDLib.Entities.Complementos.Nomina12.AccionesOTitulosEntity();

                                                foreach (XmlAttribute attr in nPercepciones.Attributes)
                                                {
                                                    switch (attr.Name)
                                                    {
                                                        case "ValorMercado": _Ades.ValorMercado = Convert.ToDecimal(attr.Value); break;
                                                        case "PrecioAlOtorgarse": _Ades.PrecioAlOtorgarse = Convert.ToDecimal(attr.Value); break;
                                                    }
                                                }
                                                percepcionEntity.AccionesOTitulos = _Ades;
                                            }
                                        }
                                        nominaEntity.Percepciones.Percepciones.Add(percepcionEntity);
                                    }

                                    // Every JubilacionPensionRetiro descendant is parsed, but each
                                    // replaces the previous one, so only the last is stored.
                                    foreach (XmlNode nJubilacionPensionRetiro in element.GetElementsByTagName("nomina12:JubilacionPensionRetiro"))
                                    {
                                        CFDLib.Entities.Complementos.Nomina12.JubilacionPensionRetiroEntity _JubilacionPensionRetiroEntity = new CFDLib.Entities.Complementos.Nomina12.JubilacionPensionRetiroEntity();
                                        foreach (XmlAttribute attr in nJubilacionPensionRetiro.Attributes)
                                        {
                                            switch (attr.Name)
                                            {
                                                case "TotalUnaExhibicion": _JubilacionPensionRetiroEntity.TotalUnaExhibicion = Convert.ToDecimal(attr.Value); break;
                                                case "TotalParcialidad": _JubilacionPensionRetiroEntity.TotalParcialidad = Convert.ToDecimal(attr.Value); break;
                                                case "MontoDiario": _JubilacionPensionRetiroEntity.MontoDiario = Convert.ToDecimal(attr.Value); break;
                                                case "IngresoAcumulable": _JubilacionPensionRetiroEntity.IngresoAcumulable = Convert.ToDecimal(attr.Value); break;
                                                case "IngresoNoAcumulable": _JubilacionPensionRetiroEntity.IngresoNoAcumulable = Convert.ToDecimal(attr.Value); break;
                                            }
                                        }
                                        nominaEntity.Percepciones.JubilacionPensionRetiro = _JubilacionPensionRetiroEntity;
                                    }

                                    // Same last-one-wins rule as JubilacionPensionRetiro above.
                                    foreach (XmlNode nSeparacionIndemnizacion in element.GetElementsByTagName("nomina12:SeparacionIndemnizacion"))
                                    {
                                        CFDLib.Entities.Complementos.Nomina12.SeparacionIndemnizacionEntity _SeparacionIndemnizacionEntity = new CFDLib.Entities.Complementos.Nomina12.SeparacionIndemnizacionEntity();
                                        foreach (XmlAttribute attr in nSeparacionIndemnizacion.Attributes)
                                        {
                                            switch (attr.Name)
                                            {
                                                // The years of service must be integer text, or
                                                // Convert.ToInt32 throws and the build fails.
                                                case "NumAñosServicio": _SeparacionIndemnizacionEntity.NumAñosServicio = Convert.ToInt32(attr.Value); break;
                                                case "TotalPagado": _SeparacionIndemnizacionEntity.TotalPagado = Convert.ToDecimal(attr.Value); break;
                                                case "UltimoSueldoMensOrd": _SeparacionIndemnizacionEntity.UltimoSueldoMensOrd = Convert.ToDecimal(attr.Value); break;
                                                case "IngresoAcumulable": _SeparacionIndemnizacionEntity.IngresoAcumulable = Convert.ToDecimal(attr.Value); break;
                                                case "IngresoNoAcumulable": _SeparacionIndemnizacionEntity.IngresoNoAcumulable = Convert.ToDecimal(attr.Value); break;
                                            }
                                        }
                                        nominaEntity.Percepciones.SeparacionIndemnizacion = _SeparacionIndemnizacionEntity;
                                    }

                                }
                            }
                        }
                    }
                    return nominaEntity;
                }
                // Reached when Ds is null, lacks a Nomina table, or that table is empty.
                return null;
            }
            catch (Exception ex)
            {
                // Callers receive a plain Exception whose message includes the original message
                // and stack trace.
                throw new Exception(ex.Message + "\n" + ex.StackTrace);
            }
        }


        /// <summary>
        /// Returns the date when it lies strictly between MinValue and MaxValue, and otherwise the
        /// current time. A default DateTime equals MinValue, so it becomes DateTime.Now.
        /// </summary>
        public DateTime ValidDate(DateTime date)
        {
            return (date > DateTime.MinValue) && (date < DateTime.MaxValue) ? date : DateTime.Now;
        }
    }
}
