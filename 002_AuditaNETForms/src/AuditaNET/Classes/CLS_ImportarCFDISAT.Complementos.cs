/*
 * Reads complements and addenda out of the CFDI XML held on a gMaestraInfo record: an order
 * number, a vales de despensa complement with its concept lines, and a fuel account statement
 * complement. Each method parses gMaestraInfo.XML into its own XmlDocument, walks the attributes
 * of the matching elements by lower-cased name into an info object, and stamps that object with
 * the record's uuid. Parse failures, conversion errors and missing data all end in a null return,
 * so callers must check for null. The methods share no state beyond the incoming record.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using System.Linq;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
namespace AuditaNET.Classes
{
    partial class CLS_ImportarCFDISAT
    {
        /// <summary>
        /// Fills the caller's AddendaNumOrden object and returns that same instance, or null when
        /// the XML fails to parse, no non-blank numOrden exists, or any exception occurs.
        /// </summary>
        public CLS_AddendaNumOrden_Info GetAddendanumOrden(CLS_gMaestraInfo gMaestraInfo, CLS_AddendaNumOrden_Info AddendaNumOrden)
        {
            try
            {
                string xml = string.Empty;
                string numOrden=String.Empty;
                xml = gMaestraInfo.XML;
                XmlDocument _doc = new XmlDocument();

                try
                {
                    _doc.LoadXml(xml);
                }
                catch (Exception)
                {
                    return null;
                }

                // When this test fails, the method falls through and returns the passed object
                // untouched rather than null.
                if (_doc != null && _doc.DocumentElement != null)
                {
                    // GetElementsByTagName matches the qualified name exactly, so only elements
                    // written as numOrden with no prefix are found.
                    foreach (XmlNode _node in _doc.GetElementsByTagName("numOrden"))
                    {
                        // Keeps the first non-blank value; if every match is blank, numOrden ends
                        // blank and the method returns null below.
                        numOrden = _node.InnerText;
                        if (!string.IsNullOrWhiteSpace(numOrden))
                        {
                            break;
                        }
                    }

                    if (!string.IsNullOrWhiteSpace(numOrden))
                    {
                        // Only these two fields are written; anything else already set on the
                        // passed object is kept.
                        AddendaNumOrden.numOrden = numOrden;
                        AddendaNumOrden.UUID = gMaestraInfo.uuid;
                    }
                    else
                    {
                        return null;
                    }
                }
            }
            catch (Exception)
            {
                return null;
            }

            return AddendaNumOrden;
        }

        public CLS_ValesDeDespensa_Info GetComplementoValesDeDespensa(CLS_gMaestraInfo gMaestraInfo)
        {
            CLS_ValesDeDespensa_Info valesDespensa = new CLS_ValesDeDespensa_Info();
            List<CLS_ValesDeDespensaDET_Info> valesDespensaDETList = new List<CLS_ValesDeDespensaDET_Info>();
            string xml = gMaestraInfo.XML;
            XmlDocument _doc = new XmlDocument();

            try
            {
                _doc.LoadXml(xml);
            }
            catch (Exception)
            {
                return null;
            }

            try
            {
                // Every matching element is visited, so when there are several, later attribute
                // values overwrite earlier ones.
                foreach (XmlNode _node in _doc.GetElementsByTagName("valesdedespensa:ValesDeDespensa"))
                {
                    foreach (XmlAttribute _attr in _node.Attributes)
                    {
                        // Lower-casing the attribute name makes the match case-insensitive, e.g.
                        // "TipoOperacion" and "tipooperacion" both land here.
                        switch (_attr.Name.ToLower())
                        {
                            case "version":
                                valesDespensa.version = Convert.ToDouble(_attr.Value);
                                break;
                            case "tipooperacion":
                                valesDespensa.tipoOperacion = _attr.Value;
                                break;
                            case "registropatronal":
                                valesDespensa.registroPatronal = _attr.Value;
                                break;
                            case "numerodecuenta":
                                valesDespensa.numeroDeCuenta = _attr.Value;
                                break;
                            case "total":
                                valesDespensa.total = Convert.ToDouble(_attr.Value);
                                // UUID is set only when a total attribute is present, so a
                                // complement without one leaves UUID unset.
                                valesDespensa.UUID = gMaestraInfo.uuid;
                                break;
                        }
                    }
                }

                // Only concepts under the first Conceptos element are read; with no Conceptos
                // element the indexer yields null, the following call throws, and the method
                // returns null.
                foreach (XmlNode _node in ((XmlElement)_doc.GetElementsByTagName("valesdedespensa:Conceptos")[0]).GetElementsByTagName("valesdedespensa:Concepto"))
                {
                    // A new detail is created and added for each Concepto even if none of its
                    // attributes match a case.
                    CLS_ValesDeDespensaDET_Info valDesDetItem = new CLS_ValesDeDespensaDET_Info();
                    foreach (XmlAttribute _attr in _node.Attributes)
                    {
                        switch (_attr.Name.ToLower())
                        {
                            case "identificador":
                                valDesDetItem.identificador = _attr.Value;
                                break;
                            case "fecha":
                                valDesDetItem.fecha = Convert.ToDateTime(_attr.Value);
                                break;
                            case "rfc":
                                valDesDetItem.rfc = _attr.Value;
                                break;
                            case "curp":
                                valDesDetItem.curp = _attr.Value;
                                break;
                            case "nombre":
                                valDesDetItem.nombre = _attr.Value;
                                break;
                            case "numseguridadsocial":
                                valDesDetItem.numSeguridadSocial = _attr.Value;
                                break;
                            case "importe":
                                valDesDetItem.importe = Convert.ToDouble(_attr.Value);
                                break;
                        }                        
                    }

                    valesDespensaDETList.Add(valDesDetItem);
                }

                // Detalles is assigned only when at least one concept line was read.
                if (valesDespensaDETList.Count > 0)
                {
                    valesDespensa.Detalles = valesDespensaDETList;
                }
            }
            catch (Exception)
            {
                return null;
            }

            if (valesDespensa == null || valesDespensa.Detalles.Count <= 0)
            {
                return null;
            }

            return valesDespensa;
        }

        public CLS_EstadoDeCuentaCombustibleInfo GetEstadoDeCuentaCombustible(CLS_gMaestraInfo gMaestraInfo)
        {
            // Stays null unless a complement element is found, which is what makes the check at
            // the end return null.
            CLS_EstadoDeCuentaCombustibleInfo estadoDeCuentaCombustible = null;
            string xml = gMaestraInfo.XML;
            XmlDocument _doc = new XmlDocument();

            try
            {
                _doc.LoadXml(xml);
            }
            catch (Exception)
            {
                return null;
            }

            try
            {
                XmlNodeList nodeList = null;

                // The ecc12-prefixed element is tried first; the ecc11 prefix is searched only
                // when none is found, so a document carrying both yields only ecc12 data.
                nodeList = _doc.GetElementsByTagName("ecc12:EstadoDeCuentaCombustible");

                if (nodeList.Count == 0) {
                    nodeList = _doc.GetElementsByTagName("ecc11:EstadoDeCuentaCombustible");
                }

                foreach (XmlNode node in nodeList)
                {
                    // A fresh object is created per element, so with several elements only the
                    // last one's values are returned.
                    estadoDeCuentaCombustible = new CLS_EstadoDeCuentaCombustibleInfo();
                    foreach (XmlAttribute attr in node.Attributes)
                    {
                        switch (attr.Name.ToLower())
                        {
                            case "tipooperacion":
                                estadoDeCuentaCombustible.TipoOperacion = attr.Value;
                                break;
                            case "numerodecuenta":
                                estadoDeCuentaCombustible.NumeroDeCuenta = attr.Value;
                                break;
                            case "subtotal":
                                estadoDeCuentaCombustible.SubTotal = Convert.ToDouble(attr.Value);
                                break;
                            case "total":
                                estadoDeCuentaCombustible.Total = Convert.ToDouble(attr.Value);
                                // As with the other complement, UUID is filled only when a total
                                // attribute exists.
                                estadoDeCuentaCombustible.UUID = gMaestraInfo.uuid;
                                break;
                        }
                    }
                }
            }
            catch
            {
                // Covers failed numeric conversions of subtotal or total as well as any other
                // error while reading attributes.
                return null;
            }

            if (estadoDeCuentaCombustible == null)
            {
                return null;
            }

            return estadoDeCuentaCombustible;
        }
    }
}
