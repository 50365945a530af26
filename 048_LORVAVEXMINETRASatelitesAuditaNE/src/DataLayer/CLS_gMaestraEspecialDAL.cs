/*
 * Reads CFDI data for the "gMaestra" book and maintains that book's header table. GetPagosG loads
 * payment XML into an inferred DataSet and rebuilds a CLS_Pago tree by matching the generated
 * "_Id" columns between parent and child tables. GetComercioExterior walks the raw complement
 * XmlElements of a Comprobante to fill CLS_ComercioExteriorInfo objects. The remaining methods
 * resolve the header table name from the book name and send formatted SQL: a UUID lookup, two
 * status updates, and index-creation scripts. ConnectionString must be set before calling the
 * update and index-running methods, since they pass it to the SQL helper.
 */
#region Using

using System;
using System.Collections.Generic;

using System.IO;
using System.Data;
using System.Xml;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Complementos;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.EntityObjects;

using LORVAVEX.MINETRA.CoreFoundation.Library;


using System.Xml.Linq;

using DataTable = System.Data.DataTable;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.Config;

#endregion
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    public partial class CLS_gMaestraEspecialDAL
    {
        #region " propiedades "

        /// <summary>
        /// Book key passed to the header-table lookups, which turn it into the physical table name
        /// that every SQL statement here targets.
        /// </summary>
        public const string m_BookName = "gMaestra";
        /// <summary>
        /// Backing store for ConnectionString; it is read directly by the index script builders and
        /// through the property elsewhere.
        /// </summary>
        private string m_ConnectionString;
        /// <summary>
        /// Set as a side effect by the two Build...Index methods to the header table name they
        /// resolved, and read by nothing else shown.
        /// </summary>
        private string HeaderTableName;


        /// <summary>
        /// Virtual so a derived DAL can point the index builders and CancelOnSatellite at another
        /// book; ActualizarFechaCambioEstatus and GetListaUUIDG read m_BookName directly, so an
        /// override does not reach them.
        /// </summary>
        public virtual string BookName
        {
            get { return m_BookName; }
        }

        /// <summary>
        /// Used by the update and index methods as the target database; nothing here sets it, so
        /// the caller must assign it first.
        /// </summary>
        public string ConnectionString
        {
            get { return m_ConnectionString; }
            set { m_ConnectionString = value; }
        }

        /// <summary>
        /// Returns a new FieldNames instance on each access; the index builders read column names
        /// from it to write them into CREATE INDEX statements.
        /// </summary>
        public virtual EntityObjects.CLS_gMaestraEspecialInfo.FieldNames FieldName
        {
            get { return new EntityObjects.CLS_gMaestraEspecialInfo.FieldNames(); }
        }

        #endregion " propiedades "

        /// <summary>
        /// Builds one CLS_Pago per Pago row, with its related documents and taxes attached by
        /// matching the parent-id columns that DataSet.ReadXml adds when it infers nested tables.
        /// FileName is read only to take the issuer RFC. Returns an empty list when no Pago table
        /// or rows exist.
        /// </summary>
        public List<CLS_Pago> GetPagosG(string FileName)
        {
            LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Pago Pago = new LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Pago();
            // Created but not used by any later step of this method.
            CLS_ComplementosPagosBAL _CLS_ComplementosPagosBAL = new CLS_ComplementosPagosBAL();

            // info starts empty; the two calls below work on it, and its CFDXML afterwards is the
            // XML that gets parsed.
            CLS_ComprobanteInfo info = new CLS_ComprobanteInfo();
            List<CLS_Pago> List = new List<CLS_Pago>();
            CLS_DoctoRelacionado d = new CLS_DoctoRelacionado();
            List<CLS_DoctoRelacionado> ld = new List<CLS_DoctoRelacionado>();

            // Addenda removal runs before ConservarPagos so that the XML kept in info excludes any
            // addenda content.
            new CLS_AddendaBAL().RemoveAddendaNode(info);
            // Passed by ref, so ConservarPagos may replace the info instance; the CFDXML read on
            // the next line is from whatever object comes back.
            new CLS_IoXMLBAL().ConservarPagos(ref info);
            // ReadXml infers the schema: each repeated element becomes a table, and each nested
            // child gets a "<Parent>_Id" column linking it to its parent row. The joins below rely
            // on this.
            StringReader Reader2 = new StringReader(info.CFDXML);
            DataSet ds = new DataSet();
            ds.ReadXml(Reader2);
            // Loaded separately from the file only for Emisor.Rfc, which is copied into each
            // payment; a null Emisor would throw at the assignment below.
            Comprobante Comp = Comprobante.LoadFromFile(FileName);
            // The ds != null checks here and below always pass because ds was just created; the
            // real guards are the table-exists and row-count tests.
            if (ds != null && ds.Tables.Contains("Pago") && ds.Tables["Pago"].Rows.Count > 0)
            {
                // Rows are visited in document order, so the returned list keeps the payment order
                // of the XML.
                foreach (DataRow pago in ds.Tables["Pago"].Rows) // for each de pagos
                {
                    CLS_Pago pg = new CLS_Pago();
                    // Every copy is guarded by Columns.Contains because inferred tables only get
                    // columns for attributes that appear somewhere in the XML; a missing column
                    // leaves the property at its default.
                    if (ds.Tables["Pago"].Columns.Contains("FechaPago"))
                    {
                        pg.FechaPago = pago["FechaPago"].ToString();
                    }
                    if (ds.Tables["Pago"].Columns.Contains("FormaDePagoP"))
                    {
                        pg.FormaDePagoP = pago["FormaDePagoP"].ToString();
                    }
                    if (ds.Tables["Pago"].Columns.Contains("MonedaP"))
                    {
                        pg.MonedaP = pago["MonedaP"].ToString();
                    }
                    // FormaDePagoP is copied a second time here, and this assignment is the one
                    // kept: an empty value becomes "0", so "" ends as "0" and "03" stays "03".
                    if (ds.Tables["Pago"].Columns.Contains("FormaDePagoP"))
                    {
                        pg.FormaDePagoP = pago["FormaDePagoP"].ToString() == "" ? "0" : pago["FormaDePagoP"].ToString();
                    }
                    if (ds.Tables["Pago"].Columns.Contains("Monto"))
                    {
                        // Empty amounts are stored as the string "0" rather than "", so later
                        // numeric parsing of Monto gets a number; for example "" becomes "0" and
                        // "150.00" is kept.
                        pg.Monto = pago["Monto"].ToString() == "" ? "0" : pago["Monto"].ToString();
                    }
                    if (ds.Tables["Pago"].Columns.Contains("NumOperacion"))
                    {
                        pg.NumOperacion = pago["NumOperacion"].ToString();
                    }
                    if (ds.Tables["Pago"].Columns.Contains("RfcEmisorCtaOrd"))
                    {
                        pg.RfcEmisorCtaOrd = pago["RfcEmisorCtaOrd"].ToString();
                    }
                    if (ds.Tables["Pago"].Columns.Contains("NomBancoOrdExt"))
                    {
                        pg.NomBancoOrdExt = pago["NomBancoOrdExt"].ToString();
                    }
                    if (ds.Tables["Pago"].Columns.Contains("CtaOrdenante"))
                    {
                        pg.CtaOrdenante = pago["CtaOrdenante"].ToString();
                    }
                    if (ds.Tables["Pago"].Columns.Contains("RfcEmisorCtaBen"))
                    {
                        pg.RfcEmisorCtaBen = pago["RfcEmisorCtaBen"].ToString();
                    }
                    if (ds.Tables["Pago"].Columns.Contains("CtaBeneficiario"))
                    {
                        pg.CtaBeneficiario = pago["CtaBeneficiario"].ToString();
                    }
                    if (ds.Tables["Pago"].Columns.Contains("TipoCadPago"))
                    {
                        pg.TipoCadPago = pago["TipoCadPago"].ToString();
                    }
                    if (ds.Tables["Pago"].Columns.Contains("CertPago"))
                    {
                        pg.CertPago = pago["CertPago"].ToString();
                    }
                    if (ds.Tables["Pago"].Columns.Contains("CadPago"))
                    {
                        pg.CadPago = pago["CadPago"].ToString();
                    }
                    if (ds.Tables["Pago"].Columns.Contains("SelloPago"))
                    {
                        pg.SelloPago = pago["SelloPago"].ToString();
                    }
                    // Every payment gets the same RFC, taken from the Comprobante loaded from
                    // FileName rather than from the parsed DataSet.
                    pg.RFC = Comp.Emisor.Rfc;
                    // Related documents are collected only when the DoctoRelacionado table exists
                    // with rows; otherwise pg.Documents keeps its default.
                    if (ds != null && ds.Tables.Contains("DoctoRelacionado") && ds.Tables["DoctoRelacionado"].Rows.Count > 0)
                    {
                        {
                            // A fresh list per payment keeps documents of different payments
                            // apart.
                            ld = new List<CLS_DoctoRelacionado>();
                            // The whole DoctoRelacionado table is scanned for each payment, so
                            // cost grows with payments times documents.
                            foreach (DataRow docto in ds.Tables["DoctoRelacionado"].Rows) // for each de doctos
                            {
                                // Joins child to parent through the inferred Pago_Id column. For
                                // example, with Pago_Id values 0 and 1 and document rows tagged 0,
                                // 0, 1, the first payment gets two documents and the second gets
                                // one. Values are compared as strings.
                                if (docto["Pago_Id"].ToString() == pago["Pago_Id"].ToString())
                                {
                                    d = new CLS_DoctoRelacionado();
                                    if (ds.Tables["DoctoRelacionado"].Columns.Contains("IdDocumento"))
                                    {
                                        d.IdDocumento = docto["IdDocumento"].ToString();
                                    }
                                    if (ds.Tables["DoctoRelacionado"].Columns.Contains("Serie"))
                                    {
                                        d.Serie = docto["Serie"].ToString();
                                    }
                                    if (ds.Tables["DoctoRelacionado"].Columns.Contains("Folio"))
                                    {
                                        d.Folio = docto["Folio"].ToString();
                                    }
                                    if (ds.Tables["DoctoRelacionado"].Columns.Contains("MonedaDR"))
                                    {
                                        d.MonedaDR = docto["MonedaDR"].ToString();
                                    }
                                    if (ds.Tables["DoctoRelacionado"].Columns.Contains("TipoCambioDR"))
                                    {
                                        // Numeric fields that may be blank are normalised to "0";
                                        // text fields such as Serie or Folio keep an empty string.
                                        d.TipoCambioDR = docto["TipoCambioDR"].ToString() == "" ? "0" : docto["TipoCambioDR"].ToString();
                                    }
                                    if (ds.Tables["DoctoRelacionado"].Columns.Contains("MetodoDePagoDR"))
                                    {
                                        d.MetodoDePagoDR = docto["MetodoDePagoDR"].ToString();
                                    }
                                    if (ds.Tables["DoctoRelacionado"].Columns.Contains("NumParcialidad"))
                                    {
                                        d.NumParcialidad = docto["NumParcialidad"].ToString();
                                    }
                                    if (ds.Tables["DoctoRelacionado"].Columns.Contains("ImpSaldoAnt"))
                                    {
                                        d.ImpSaldoAnt = docto["ImpSaldoAnt"].ToString() == "" ? "0" : docto["ImpSaldoAnt"].ToString();
                                    }
                                    if (ds.Tables["DoctoRelacionado"].Columns.Contains("ImpPagado"))
                                    {
                                        d.ImpPagado = docto["ImpPagado"].ToString() == "" ? "0" : docto["ImpPagado"].ToString();
                                    }
                                    if (ds.Tables["DoctoRelacionado"].Columns.Contains("ImpSaldoInsoluto"))
                                    {
                                        d.ImpSaldoInsoluto = docto["ImpSaldoInsoluto"].ToString() == "" ? "0" : docto["ImpSaldoInsoluto"].ToString();
                                    }
                                    ld.Add(d);
                                }
                            }

                            // Assigned after the scan, so a payment with no matching rows still
                            // receives an empty list.
                            pg.Documentos = ld;
                        }
                    }
                    // final del Doc relacionado
                    if (ds != null && ds.Tables.Contains("Impuestos") && ds.Tables["Impuestos"].Rows.Count > 0)
                    {
                        // for each de impuestos
                        CLS_Impuestos I = new CLS_Impuestos();
                        // L collects only the Impuestos rows that belong to this payment.
                        List<CLS_Impuestos> L = new List<CLS_Impuestos>();
                        foreach (DataRow imp in ds.Tables["Impuestos"].Rows)
                        {
                            // Taxes link to their payment by Pago_Id, the same as documents.
                            if (imp["Pago_Id"].ToString() == pago["Pago_Id"].ToString())
                            {
                                I = new CLS_Impuestos();
                                if (ds.Tables["Impuestos"].Columns.Contains("TotalImpuestosRetenidos"))
                                {
                                    I.TotalImpuestosRetenidos = imp["TotalImpuestosRetenidos"].ToString() == "" ? "0" : imp["TotalImpuestosRetenidos"].ToString();
                                }
                                if (ds.Tables["Impuestos"].Columns.Contains("TotalImpuestosTrasladados"))
                                {
                                    I.TotalImpuestosTrasladados = imp["TotalImpuestosTrasladados"].ToString() == "" ? "0" : imp["TotalImpuestosTrasladados"].ToString();
                                }
                                // Withholding details are two levels down: Impuestos to
                                // Retenciones by Impuestos_Id, then Retenciones to Retencion by
                                // Retenciones_Id.
                                if (ds != null && ds.Tables.Contains("Retenciones") && ds.Tables["Retenciones"].Rows.Count > 0)
                                {
                                    foreach (DataRow ret in ds.Tables["Retenciones"].Rows)
                                    {
                                        // Each Retenciones row under this Impuestos row gets its
                                        // own CLS_Retencion list, built from the Retencion rows
                                        // that carry its Retenciones_Id.
                                        if (ret["Impuestos_Id"].ToString() == imp["Impuestos_Id"].ToString())
                                        {

                                            // Aqui va el ds de cada retencion
                                            if (ds != null && ds.Tables.Contains("Retencion") && ds.Tables["Retencion"].Rows.Count > 0)
                                            {
                                                // lr is rebuilt for each matching Retenciones row;
                                                // if several match one Impuestos row, the list
                                                // assigned last is the one kept.
                                                CLS_Retencion r = new CLS_Retencion();
                                                List<CLS_Retencion> lr = new List<CLS_Retencion>();
                                                foreach (DataRow sret in ds.Tables["Retencion"].Rows)
                                                {
                                                    // Example: a Retenciones row with Retenciones_Id 0
                                                    // collects every Retencion row whose Retenciones_Id
                                                    // is 0.
                                                    if (sret["Retenciones_Id"].ToString() == ret["Retenciones_Id"].ToString())
                                                    {
                                                        r = new CLS_Retencion();
                                                        if (ds.Tables["Retencion"].Columns.Contains("Impuesto"))
                                                        {
                                                            r.Impuesto = sret["Impuesto"].ToString();
                                                        }
                                                        if (ds.Tables["Retencion"].Columns.Contains("Importe"))
                                                        {
                                                            r.Importe = sret["Importe"].ToString() == "" ? "0" : sret["Importe"].ToString();
                                                        }
                                                        lr.Add(r);
                                                    }
                                                }
                                                // Assigned even when no Retencion row matched, which
                                                // leaves an empty list.
                                                I.Retenciones = lr;
                                            }
                                            // fin del ds del retenido
                                        }
                                    }
                                }
                                // Aqui va el ds del traslado
                                if (ds != null && ds.Tables.Contains("Traslados") && ds.Tables["Traslados"].Rows.Count > 0)
                                {
                                    // Transfers mirror withholdings: Impuestos to Traslados by
                                    // Impuestos_Id, then Traslados to Traslado by Traslados_Id.
                                    foreach (DataRow tra in ds.Tables["Traslados"].Rows)
                                    {
                                        // Only Traslados rows under the current Impuestos row are
                                        // expanded.
                                        if (tra["Impuestos_Id"].ToString() == imp["Impuestos_Id"].ToString())
                                        {
                                            if (ds != null && ds.Tables.Contains("Traslado") && ds.Tables["Traslado"].Rows.Count > 0)
                                            {
                                                CLS_Traslado t = new CLS_Traslado();
                                                List<CLS_Traslado> lt = new List<CLS_Traslado>();
                                                foreach (DataRow dtra in ds.Tables["Traslado"].Rows)
                                                {
                                                    // Each matching Traslado row becomes one
                                                    // CLS_Traslado; a blank TasaOCuota or Importe
                                                    // becomes "0".
                                                    if (dtra["Traslados_Id"].ToString() == tra["Traslados_Id"].ToString())
                                                    {
                                                        t = new CLS_Traslado();
                                                        if (ds.Tables["Traslado"].Columns.Contains("Impuesto"))
                                                        {
                                                            t.Impuesto = dtra["Impuesto"].ToString();
                                                        }
                                                        if (ds.Tables["Traslado"].Columns.Contains("TipoFactor"))
                                                        {
                                                            t.TipoFactor = dtra["TipoFactor"].ToString();
                                                        }
                                                        if (ds.Tables["Traslado"].Columns.Contains("TasaOCuota"))
                                                        {
                                                            t.TasaOCuota = dtra["TasaOCuota"].ToString() == "" ? "0" : dtra["TasaOCuota"].ToString();
                                                        }
                                                        if (ds.Tables["Traslado"].Columns.Contains("Importe"))
                                                        {
                                                            t.Importe = dtra["Importe"].ToString() == "" ? "0" : dtra["Importe"].ToString();
                                                        }
                                                        lt.Add(t);
                                                    }
                                                }
                                                // As with withholdings, when several Traslados rows
                                                // match, the last list wins.
                                                I.Traslados = lt;
                                            }
                                        }
                                        // fin del ds del Traslado
                                    }
                                }
                                L.Add(I);
                            }
                            // Runs once per scanned Impuestos row, always with the same L, so the
                            // payment ends up holding every tax entry matched so far.
                            pg.Impuestos = L;
                        }
                    }
                    // final del Impuesto
                    List.Add(pg);
                }
            }

            // One entry per Pago row, or an empty list.
            return List;
        }
        /// <summary>
        /// Scans the Comprobante's complement elements for "cce11:ComercioExterior" and maps its
        /// attributes and child elements into entity objects. Attribute names are lower-cased
        /// before matching, so their case does not matter, but element names must match the "cce11"
        /// prefix exactly.
        /// </summary>
        public List<CLS_ComercioExteriorInfo> GetComercioExterior(Comprobante Comprobante)
        {
            // The Emisor, Receptor, Destinatario, Propietario and Comercio objects are created
            // once, before the loop, and are reused for every element that matches.
            LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_Emisor Emisor = new LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_Emisor();
            LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_Receptor Receptor = new LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_Receptor();
            CLS_Destinatario Destinatario = new CLS_Destinatario();
            CLS_Propietario Propietario = new CLS_Propietario();
            CLS_ComercioExteriorInfo Comercio = new CLS_ComercioExteriorInfo();
            List<CLS_ComercioExteriorInfo> List = new List<CLS_ComercioExteriorInfo>();
            // Complemento is dereferenced without a null check; only a null or empty Any list
            // skips the scan and returns an empty list.
            if (Comprobante.Complemento.Any != null && Comprobante.Complemento.Any.Count > 0)
            {
                foreach (XmlElement item in Comprobante.Complemento.Any)
                {
                    // Compares the qualified name, so the same element under a different namespace
                    // prefix is not recognised.
                    if (item.Name == "cce11:ComercioExterior")
                    {
                        List<LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_Mercancia> ListMerca = new List<LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_Mercancia>();
                        // This placeholder is replaced with a new object for each Mercancia
                        // element below.
                        LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_Mercancia Merca = new LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_Mercancia();

                        CLS_DescripcionEspecifica DZE = new CLS_DescripcionEspecifica();
                        // para los atributos del comercio exterior
                        foreach (XmlAttribute ComercioAtts in item.Attributes)
                        {
                            // Lower-casing lets "TipoCambioUSD" and "tipocambiousd" both match the
                            // same case label. Attributes with no matching label are ignored.
                            string ComercioAtts2 = ComercioAtts.Name.ToLower() ?? "";
                            switch (ComercioAtts2)
                            {
                                case "certificadoorigen":
                                    // Convert.ToInt32 throws FormatException on text that is not
                                    // an integer, which ends the whole method. An attribute that
                                    // is present but malformed therefore aborts parsing.
                                    Comercio.CertificadoOrigen = Convert.ToInt32(ComercioAtts.Value);
                                    break;
                                case "clavedepedimento":
                                    Comercio.ClaveDePedimento = ComercioAtts.Value;
                                    break;
                                case "incoterm":
                                    Comercio.Incoterm = ComercioAtts.Value;
                                    break;
                                case "motivotraslado":
                                    Comercio.MotivoTraslado = ComercioAtts.Value;
                                    break;
                                case "numcertificadoorigen":
                                    Comercio.NumCertificadoOrigen = ComercioAtts.Value;
                                    break;
                                case "numeroexportadorconfiable":
                                    Comercio.NumeroExportadorConfiable = ComercioAtts.Value;
                                    break;
                                case "subdivision":
                                    Comercio.Subdivision = Convert.ToInt32(ComercioAtts.Value);
                                    break;
                                case "tipocambiousd":
                                    // Convert.ToDecimal parses with the current culture, so the
                                    // decimal separator that is accepted depends on the thread
                                    // culture.
                                    Comercio.TipoCambioUSD = Convert.ToDecimal(ComercioAtts.Value);
                                    break;
                                case "tipooperacion":
                                    Comercio.TipoOperacion = ComercioAtts.Value;
                                    break;
                                case "totalusd":
                                    Comercio.TotalUSD = Convert.ToDecimal(ComercioAtts.Value);
                                    break;
                                case "version":
                                    Comercio.Version = ComercioAtts.Value;
                                    break;
                                case "observaciones":
                                    Comercio.Observaciones = ComercioAtts.Value;
                                    break;
                            }
                        }
                        // para Emisor
                        foreach (XmlNode item2 in item.GetElementsByTagName("cce11:Emisor"))
                        {
                            // GetElementsByTagName searches all descendants. The issuer attributes
                            // are read here, and only "curp" is kept.
                            foreach (XmlAttribute hj in item2.Attributes)
                            {
                                string hj2 = hj.Name.ToLower() ?? "";
                                if (hj2 == "curp")
                                {
                                    Emisor.Curp = hj.Value;
                                }
                            }
                            // Attached before its address is filled; the address fields set below
                            // are written through the same reference.
                            Comercio.Emisor = Emisor;
                            // Only direct children named "cce11:Domicilio" are read for the issuer
                            // address.
                            foreach (XmlNode item3 in item2.ChildNodes)
                            {
                                if (item3.Name == "cce11:Domicilio")
                                {
                                    foreach (XmlAttribute EmisorD in item3.Attributes)
                                    {
                                        string EmisorD2 = EmisorD.Name.ToLower() ?? "";
                                        switch (EmisorD2)
                                        {
                                            case "calle":
                                                Emisor.Domicilio.Calle = EmisorD.Value;

                                                break;
                                            case "numeroexterior":
                                                Emisor.Domicilio.NumeroExterior = EmisorD.Value;


                                                break;
                                            case "numerointerior":
                                                Emisor.Domicilio.NumeroInterior = EmisorD.Value;


                                                break;
                                            case "colonia":
                                                Emisor.Domicilio.Colonia = EmisorD.Value;


                                                break;
                                            case "localidad":
                                                Emisor.Domicilio.Localidad = EmisorD.Value;


                                                break;
                                            case "referencia":
                                                Emisor.Domicilio.Referencia = EmisorD.Value;


                                                break;
                                            case "municipio":
                                                Emisor.Domicilio.Municipio = EmisorD.Value;


                                                break;
                                            case "estado":
                                                Emisor.Domicilio.Estado = EmisorD.Value;


                                                break;
                                            case "pais":
                                                Emisor.Domicilio.Pais = EmisorD.Value;


                                                break;
                                            case "codigopostal":
                                                Emisor.Domicilio.CodigoPostal = EmisorD.Value;


                                                break;
                                        }

                                    }
                                }
                            }
                        }
                        // para propietario
                        foreach (XmlNode item4 in item.GetElementsByTagName("cce11:Propietario"))
                        {
                            // Propietario values are read here, but no line of this method assigns
                            // Propietario to Comercio.
                            foreach (XmlAttribute pp in item4.Attributes)
                            {
                                string pp2 = pp.Name.ToLower() ?? "";
                                switch (pp2)
                                {
                                    case "numregidtrib":
                                        Propietario.NumRegIdTrib = pp.Value;
                                        break;
                                    case "residenciafiscal":
                                        Propietario.ResidenciaFiscal = pp.Value;
                                        break;
                                }
                            }
                        }
                        // para Receptor
                        foreach (XmlNode item5 in item.GetElementsByTagName("cce11:Receptor"))
                        {
                            // Receptor keeps "curp" and "numregidtrib"; other attributes are
                            // ignored.
                            foreach (XmlAttribute rr in item5.Attributes)
                            {
                                string rr2 = rr.Name.ToLower() ?? "";
                                switch (rr2)
                                {
                                    case "curp":
                                        Receptor.Curp = rr.Value;
                                        break;
                                    case "numregidtrib":
                                        Receptor.NumRegIdTrib = rr.Value;
                                        break;
                                }
                            }
                            // As with Emisor, the address is filled through the already-attached
                            // reference.
                            Comercio.Receptor = Receptor;
                            // Address parsing uses only direct Domicilio children of the Receptor
                            // element.
                            foreach (XmlNode item6 in item5.ChildNodes)
                            {
                                if (item6.Name == "cce11:Domicilio")
                                {
                                    foreach (XmlAttribute ReceptorD in item6.Attributes)
                                    {
                                        string ReceptorD2 = ReceptorD.Name.ToLower() ?? "";
                                        switch (ReceptorD2)
                                        {
                                            case "calle":
                                                Receptor.Domicilio.Calle = ReceptorD.Value;
                                                break;
                                            case "numeroexterior":
                                                Receptor.Domicilio.NumeroExterior = ReceptorD.Value;
                                                break;
                                            case "numerointerior":
                                                Receptor.Domicilio.NumeroInterior = ReceptorD.Value;
                                                break;
                                            case "colonia":
                                                Receptor.Domicilio.Colonia = ReceptorD.Value;
                                                break;
                                            case "localidad":
                                                Receptor.Domicilio.Localidad = ReceptorD.Value;
                                                break;
                                            case "referencia":
                                                Receptor.Domicilio.Referencia = ReceptorD.Value;
                                                break;
                                            case "municipio":
                                                Receptor.Domicilio.Municipio = ReceptorD.Value;
                                                break;
                                            case "estado":
                                                Receptor.Domicilio.Estado = ReceptorD.Value;
                                                break;
                                            case "pais":
                                                Receptor.Domicilio.Pais = ReceptorD.Value;
                                                break;
                                            case "codigopostal":
                                                Receptor.Domicilio.CodigoPostal = ReceptorD.Value;
                                                break;
                                        }
                                    }
                                }
                            }
                        }
                        // para Destinatario
                        foreach (XmlNode item7 in item.GetElementsByTagName("cce11:Destinatario"))
                        {
                            // Destinatario keeps CURP, tax registration id, RFC and name; other
                            // attributes are ignored.
                            foreach (XmlAttribute dd in item7.Attributes)
                            {
                                string dd2 = dd.Name.ToLower() ?? "";
                                switch (dd2)
                                {
                                    case "curp":
                                        Destinatario.Curp = dd.Value;
                                        break;
                                    case "numregidtrib":
                                        Destinatario.NumRegIdTrib = dd.Value;
                                        break;
                                    case "rfc":
                                        Destinatario.Rfc = dd.Value;
                                        break;
                                    case "nombre":
                                        Destinatario.Nombre = dd.Value;
                                        break;
                                }
                            }
                            // If several Destinatario elements exist, they all write into this one
                            // object, so later values overwrite earlier ones.
                            Comercio.Destinatario = Destinatario;
                            foreach (XmlNode item8 in item7.ChildNodes)
                            {
                                if (item8.Name == "cce11:Domicilio")
                                {
                                    foreach (XmlAttribute DestinatarioD in item8.Attributes)
                                    {
                                        string DestinatarioD2 = DestinatarioD.Name.ToLower() ?? "";
                                        switch (DestinatarioD2)
                                        {
                                            case "calle":
                                                Destinatario.Domicilio.Calle = DestinatarioD.Value;
                                                break;
                                            case "numeroexterior":
                                                Destinatario.Domicilio.NumeroExterior = DestinatarioD.Value;
                                                break;
                                            case "numerointerior":
                                                Destinatario.Domicilio.NumeroInterior = DestinatarioD.Value;
                                                break;
                                            case "colonia":
                                                Destinatario.Domicilio.Colonia = DestinatarioD.Value;
                                                break;
                                            case "localidad":
                                                Destinatario.Domicilio.Localidad = DestinatarioD.Value;
                                                break;
                                            case "referencia":
                                                Destinatario.Domicilio.Referencia = DestinatarioD.Value;
                                                break;
                                            case "municipio":
                                                Destinatario.Domicilio.Municipio = DestinatarioD.Value;
                                                break;
                                            case "estado":
                                                Destinatario.Domicilio.Estado = DestinatarioD.Value;
                                                break;
                                            case "pais":
                                                Destinatario.Domicilio.Pais = DestinatarioD.Value;
                                                break;
                                            case "codigopostal":
                                                Destinatario.Domicilio.CodigoPostal = DestinatarioD.Value;
                                                break;
                                        }
                                    }
                                }
                            }
                        }
                        // para mercancias
                        foreach (XmlNode item9 in item.GetElementsByTagName("cce11:Mercancia"))
                        {
                            // A new Mercancia per element keeps each item's attributes and
                            // descriptions separate.
                            Merca = new LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_Mercancia();
                            foreach (XmlAttribute mer in item9.Attributes)
                            {
                                string mer2 = mer.Name.ToLower() ?? "";
                                switch (mer2)
                                {
                                    case "noidentificacion":
                                        Merca.NoIdentificacion = mer.Value;
                                        break;
                                    case "fraccionarancelaria":
                                        Merca.FraccionArancelaria = mer.Value;
                                        break;
                                    case "cantidadaduana":
                                        // Quantity and value attributes go through
                                        // Convert.ToDecimal and throw on non-numeric text;
                                        // identifiers and units stay strings.
                                        Merca.CantidadAduana = Convert.ToDecimal(mer.Value);
                                        break;
                                    case "unidadaduana":
                                        Merca.UnidadAduana = mer.Value;
                                        break;
                                    case "valorunitarioaduana":
                                        Merca.ValorUnitarioAduana = Convert.ToDecimal(mer.Value);
                                        break;
                                    case "valordolares":
                                        Merca.ValorDolares = Convert.ToDecimal(mer.Value);
                                        break;
                                }
                            }
                            // Only direct children of this Mercancia are checked, so descriptions
                            // belong to the item they are nested in.
                            foreach (XmlNode item10 in item9.ChildNodes)
                            {
                                // Each "cce11:DescripcionesEspecificas" element produces one
                                // CLS_DescripcionEspecifica.
                                if (item10.Name == "cce11:DescripcionesEspecificas")
                                {
                                    // A new instance per element stops later descriptions from
                                    // overwriting earlier ones in the list.
                                    DZE = new CLS_DescripcionEspecifica();
                                    foreach (XmlAttribute dEs in item10.Attributes)
                                    {
                                        string dEs2 = dEs.Name.ToLower() ?? "";
                                        switch (dEs2)
                                        {
                                            case "marca":
                                                DZE.Marca = dEs.Value;
                                                break;
                                            case "modelo":
                                                DZE.Modelo = dEs.Value;
                                                break;
                                            case "submodelo":
                                                DZE.SubModelo = dEs.Value;
                                                break;
                                            case "numeroserie":
                                                DZE.NumeroSerie = dEs.Value;
                                                break;
                                        }
                                    }
                                    // Relies on DescripcionesEspecificas already being a list on
                                    // each new Mercancia.
                                    Merca.DescripcionesEspecificas.Add(DZE);
                                }
                            }

                            // Relies on Comercio.Mercancias already existing; each call appends to
                            // the same shared Comercio.
                            Comercio.Mercancias.Add(Merca);
                        }
                        // para asignar los valores a la lista
                        if (Comercio != null)
                        {
                            // Comercio is never null here, so one entry is added for each matching
                            // ComercioExterior element.
                            List.Add(Comercio);
                        }
                    }
                }
            }
            // Empty when there are no complement elements or none named "cce11:ComercioExterior".
            return List;
        }
        /// <summary>
        /// Returns the UUIDs from the comma-separated input that already have a row in the header
        /// table with NUM_DOC greater than zero. Any failure is rethrown as a plain Exception whose
        /// message is prefixed with "GetCFDIsInserted:".
        /// </summary>
        public DataTable GetListaUUIDG(string ListaUUIDs)
        {

            try
            {

                // Used only to resolve the header table name, with this instance's connection
                // string.
                CLS_MAESTRA clsMaestraDAL = new CLS_MAESTRA();
                clsMaestraDAL.ConnectionString = this.ConnectionString;

                // A null or empty name is not checked here, so it would show up as a SQL error
                // that the catch block wraps.
                string headerTableName = clsMaestraDAL.GetHeaderTableName(m_BookName);
                // The input is rebuilt by BuildUuidInList into quoted, escaped literals; for
                // example "a,b" becomes "'a','b'" inside IN (...).
                return PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(string.Format("select UUID from {0} where UUID in ({1}) and NUM_DOC > 0;", headerTableName, BuildUuidInList(ListaUUIDs)), LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_BOOK);
            }
            catch (Exception Ex)
            {
                // Only the message is carried over; the original exception is not attached as an
                // inner exception.
                throw new Exception(string.Format("GetCFDIsInserted: {0}", Ex.Message));
            }
        }
        /// <summary>
        /// Turns a comma-separated list into SQL string literals. Each item is trimmed and, if
        /// already wrapped in single quotes, unwrapped and unescaped, then escaped and wrapped
        /// again. This lets quoted and unquoted input give the same result.
        /// </summary>
        private static string BuildUuidInList(string listaUUIDs)
        {
            List<string> items = new List<string>();
            // A null list is treated as empty. Splitting "" yields one empty item, so the result
            // is '' rather than an empty IN list.
            foreach (string raw in (listaUUIDs ?? string.Empty).Split(','))
            {
                string item = raw.Trim();
                // Requires at least two characters, so a lone "'" is not treated as a quoted value
                // and is escaped instead.
                if (item.Length >= 2 && item[0] == '\'' && item[item.Length - 1] == '\'')
                {
                    // Example: "'O''Neil'" is unwrapped to "O''Neil" and then unescaped to
                    // "O'Neil", so it is not escaped twice below.
                    item = item.Substring(1, item.Length - 2).Replace("''", "'");
                }
                // Doubling each quote keeps the value inside its literal: "O'Neil" becomes
                // "'O''Neil'", and "ab" becomes "'ab'".
                items.Add("'" + item.Replace("'", "''") + "'");
            }
            // Joined with plain commas, for example "'a','b','c'".
            return string.Join(",", items);
        }
        /// <summary>
        /// Updates one header row, chosen by num_doc from gMaestraInfo.ID, with the cancel flag,
        /// information text and validity flag. It returns true once the statement is sent, or
        /// throws when the header table cannot be resolved.
        /// </summary>
        public virtual bool ActualizarFechaCambioEstatus(LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo gMaestraInfo)
        {
            // The lookup object gets no connection string here, unlike in GetListaUUIDG.
            CLS_MAESTRA clsMaestraDAL = new CLS_MAESTRA();
            string headerTableName = clsMaestraDAL.GetHeaderTableName(m_BookName);
            // An empty table name stops the method before any SQL is built.
            if (!string.IsNullOrEmpty(headerTableName))
            {
                // FechaCambioEstatus is written only while it is still null. When Cancelado is
                // true, a null date becomes getdate(); when false, NULL is written back, so the
                // column stays null. An existing date is never overwritten. Informacion has its
                // quotes doubled and is placed inside quotes; the booleans become 1 or 0.
                PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(String.Format(
                            "update {0} set " +
                            "FechaCambioEstatus  = case when FechaCambioEstatus is null then {1} else FechaCambioEstatus end," +
                            " Cancelado = {2}," +
                            "Informacion='{3}'," +
                            "IsValid={4} " +
                            "where num_doc = {5}",
                    headerTableName,
                    gMaestraInfo.Cancelado ? "getdate()" : "NULL",
                    gMaestraInfo.Cancelado ? 1 : 0,
                    (gMaestraInfo.Informacion ?? string.Empty).Replace("'", "''"),
                    gMaestraInfo.IsValid ? 1 : 0,
                    gMaestraInfo.ID),
                    ConnectionString);
                // Success means the statement ran without throwing; the number of affected rows is
                // not checked.
                return true;
            }
            else
                throw new Exception(string.Format("No fue posible encontrar la tabla de encabezado del book {0}.", m_BookName));
        }

        /// <summary>
        /// Marks a cancellation on the header rows whose uuid starts with the given value. Column
        /// names come from the FieldName argument rather than fixed text, so a caller can aim the
        /// update at differently named columns.
        /// </summary>
        public virtual bool CancelOnSatellite(LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo MaestraInfo, LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo.FieldNames FieldName)
        {
            CLS_MAESTRA clsMaestraDAL = new CLS_MAESTRA();
            // Uses the virtual BookName, so a subclass that overrides it changes which table is
            // updated.
            string headerTableName = clsMaestraDAL.GetHeaderTableName(this.BookName);
            if (!string.IsNullOrEmpty(headerTableName))
            {
                // The change date is set to getdate() only when it is null, and kept otherwise.
                // Cancelado becomes 1 or 0, and Informacion and uuid have their quotes doubled.
                // The uuid filter is a LIKE prefix match: "ABC" matches "ABC" and "ABCD"; a null
                // uuid becomes an empty prefix.
                PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(
                string.Empty +
                string.Format("update {0} set ", headerTableName) +
                string.Format("{0} = case when {0} is null then getdate() else {0} end,", FieldName.FechaCambioEstatus) +
                string.Format("{0} = {1} ,", FieldName.Cancelado, MaestraInfo.Cancelado ? 1 : 0) +
                string.Format("{0} = '{1}' ", FieldName.Informacion, (MaestraInfo.Informacion ?? string.Empty).Replace("'", "''")) +
                string.Format("where {0} like '{1}%' ", FieldName.uuid, (MaestraInfo.uuid ?? string.Empty).Replace("'", "''")),
                   this.ConnectionString);
                // Returns true after execution without checking how many rows changed.
                return true;
            }
            else
                throw new Exception(string.Format("No fue posible encontrar la tabla de encabezado del book {0}.", m_BookName));
        }


        /// <summary>
        /// Runs the script from BuidQueryAnioMesOrigenIndex with this instance's connection string.
        /// The script checks for the index first, so running it again does not try to create it
        /// twice.
        /// </summary>
        public bool CreateAnioMesOrigenIndex()
        {

            // Exceptions from building or running the script reach the caller; the method itself
            // only ever returns true.
            PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(BuidQueryAnioMesOrigenIndex(), this.ConnectionString, 900);
            return true;

        }

        /// <summary>
        /// Builds a T-SQL script that creates an index on the year, month and origin columns of the
        /// header table, unless an index with that name already exists.
        /// </summary>
        public string BuidQueryAnioMesOrigenIndex()
        {

            // This lookup object gets the connection string but is not used afterwards; the table
            // name comes from Functions.GetHeaderTableName.
            CLS_MAESTRA clsMaestraDAL = new CLS_MAESTRA();
            clsMaestraDAL.ConnectionString = this.m_ConnectionString;

            // Also stores the result in the HeaderTableName field, so the field keeps the last
            // name resolved.
            HeaderTableName = CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName(BookName);
            if (!string.IsNullOrEmpty(HeaderTableName))
            {

                System.Text.StringBuilder Script = new System.Text.StringBuilder();
                // The index name embeds the table name, for example "idx_T_AnioMesOrigen" for
                // table "T", so the existence check in sysindexes works per book.
                Script.AppendLine(string.Format("IF NOT EXISTS (SELECT name FROM sysindexes WHERE name = 'idx_{0}_AnioMesOrigen')", HeaderTableName));
                // AppendLine puts the IF and the CREATE on separate lines, and the IF guards only
                // the single CREATE statement that follows.
                Script.AppendLine(string.Format("create index [idx_{0}_AnioMesOrigen] ON [dbo].[{0}] ([{1}],[{2}],[{3}])", HeaderTableName, this.FieldName.Año, this.FieldName.Mes, this.FieldName.Origen));

                return Script.ToString();

            }
            else
                throw new Exception(string.Format("No fue posible encontrar la tabla del book [{0}].", BookName));
        }

        
        /// <summary>
        /// Runs the ResumenAnual index script against this instance's connection string and returns
        /// true unless an exception is thrown.
        /// </summary>
        public bool CreateResumenAnualIndex()
        {
            PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(BuildQueryResumenAnualIndex(), this.ConnectionString, 900);

            return true;

        }
        /// <summary>
        /// Builds a guarded CREATE INDEX script on five key columns with six included columns,
        /// named "idx_&lt;table&gt;_ResumenAnual".
        /// </summary>
        public string BuildQueryResumenAnualIndex()
        {

            CLS_MAESTRA clsMaestraDAL = new CLS_MAESTRA();
            clsMaestraDAL.ConnectionString = this.m_ConnectionString;

            // Same resolution as the other builder; it overwrites HeaderTableName with the value
            // for the current BookName.
            HeaderTableName = CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName(BookName);
            if (!string.IsNullOrEmpty(HeaderTableName))
            {

                System.Text.StringBuilder Script = new System.Text.StringBuilder();
                // The existence test uses the same name as the CREATE below, so a repeated run
                // skips the create.
                Script.AppendLine(string.Format("IF NOT EXISTS (SELECT name FROM sysindexes WHERE name = 'idx_{0}_ResumenAnual')", HeaderTableName));
                // Placeholders 1 to 5 are the ascending keys (Cancelado, Origen, TipoComprobante,
                // AgrupacionId, ID). Placeholders 6 to 11 are the INCLUDE columns (Moneda,
                // FechaFacturacion, Iva, Subtotal, Total, TipoDeCambio). The index is placed on
                // the PRIMARY filegroup with ONLINE = OFF.
                Script.AppendLine(string.Format("create index [idx_{0}_ResumenAnual] ON [dbo].[{0}] ([{1}] ASC,[{2}] ASC,[{3}] ASC,[{4}] ASC,[{5}] ASC)INCLUDE ( \t[{6}],[{7}],[{8}],[{9}],[{10}],[{11}]) WITH (SORT_IN_TEMPDB = OFF, DROP_EXISTING = OFF, ONLINE = OFF) ON [PRIMARY]",
                    HeaderTableName,
                    FieldName.Cancelado,
                    FieldName.Origen,
                    FieldName.TipoComprobante,
                    FieldName.AgrupacionId,
                    FieldName.ID,
                    FieldName.Moneda,
                    FieldName.FechaFacturacion,
                    FieldName.Iva,
                    FieldName.Subtotal,
                    FieldName.Total,
                    FieldName.TipoDeCambio));

                return Script.ToString();

            }
            else
                throw new Exception(string.Format("No fue posible encontrar la tabla del book [{0}].", BookName));

        }
        /// <summary>
        /// Unlike the other two index methods, the script for this one is built by CLS_gMaestraDAL;
        /// this class only runs it on its own connection string.
        /// </summary>
        public bool CreateComprobantesImportadosIndex()
        {

            // A new CLS_gMaestraDAL is created just to build the script, so none of this
            // instance's state goes into the SQL text.
            PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(new LORVAVEX.MINETRA.Satelites.Facturak.Data.CLS_gMaestraDAL().BuildQueryComprobantesImportadosIndex(), this.ConnectionString, 900);

            return true;
        }
    }

}
