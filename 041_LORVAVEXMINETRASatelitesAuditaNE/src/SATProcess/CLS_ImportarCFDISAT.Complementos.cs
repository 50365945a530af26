/*
 * Reads two payment complements out of the XML text held by a CFDI_gMaestraInfo record: a voucher
 * complement with a header plus concept lines, and a fuel account-statement header. Each method
 * parses the XML into an XmlDocument, finds elements by their literal prefixed tag name, and
 * copies known attributes onto an info object through a switch on the lower-cased attribute name.
 * Any parse failure or exception during reading makes the method return null rather than throw, so
 * callers treat null as "complement absent or unreadable". The record's uuid is copied onto the
 * result only when a total attribute is present.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml;
using System.Xml.Serialization;
using System.Xml.Schema;

using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.Common;

using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess
{
    internal partial class CLS_ImportarCFDISAT
    {

        /// <summary>
        /// Builds the voucher header and its list of concept rows; returns null if the XML cannot
        /// be loaded, if any step throws, or if no concept rows are found.
        /// </summary>
        public CLS_ValesDeDespensa_Info GetComplementoValesDeDespensa(CLS_gMaestraInfo gMaestraInfo)
        {
            CLS_ValesDeDespensa_Info ValesDeDespensa = new CLS_ValesDeDespensa_Info();
            List<CLS_ValesDeDespensaDET_Info> ValesDeDespensaDET_infolist = new List<CLS_ValesDeDespensaDET_Info>();
            string xml = gMaestraInfo.XML;
            XmlDocument doc = new XmlDocument();
            try
            {
                // A malformed or empty XML string makes LoadXml throw, which is turned into a null
                // result.
                doc.LoadXml(xml);
            }
            catch (Exception)
            {
                return null;
            }
            try
            {
                // Tags are matched by their literal prefixed name, so a document using a different
                // prefix for the same namespace yields no matches; if several header elements
                // exist, later ones overwrite the earlier values.
                foreach (XmlElement standarDeProcedenciaXmlElement in doc.GetElementsByTagName("valesdedespensa:ValesDeDespensa"))
                {
                    foreach (XmlAttribute attribute in standarDeProcedenciaXmlElement.Attributes)
                    {
                        // Lower-casing makes the match case-insensitive; attributes whose names
                        // are not listed, such as namespace declarations, are ignored.
                        switch (attribute.Name.ToLower())
                        {
                            case "version":
                                ValesDeDespensa.version = Convert.ToDouble(attribute.Value);
                                break;
                            case "tipooperacion":
                                ValesDeDespensa.tipoOperacion = attribute.Value;
                                break;
                            case "registropatronal":
                                ValesDeDespensa.registroPatronal = attribute.Value;
                                break;
                            case "numerodecuenta":
                                ValesDeDespensa.numeroDeCuenta = attribute.Value;
                                break;
                            case "total":
                                ValesDeDespensa.total = Convert.ToDouble(attribute.Value);
                                // UUID is set only here, so a header without a total attribute
                                // leaves UUID unset.
                                ValesDeDespensa.UUID = gMaestraInfo.uuid;
                                break;
                        }
                    }
                }//termina foreach.

                // Only the first Conceptos element is read; if none exists the indexer gives null,
                // the cast call throws, and the catch returns null.
                foreach(XmlNode standarDeProcedenciaXmlElement in ((XmlElement)doc.GetElementsByTagName("valesdedespensa:Conceptos")[0]).GetElementsByTagName("valesdedespensa:Concepto"))
                {
                    // A new row per Concepto element, so attributes never carry over between rows.
                    CLS_ValesDeDespensaDET_Info det = new CLS_ValesDeDespensaDET_Info();

                    foreach (XmlAttribute attribute in standarDeProcedenciaXmlElement.Attributes)
                    {
                        switch (attribute.Name.ToLower())
                        {
                            case "identificador":
                                det.identificador = attribute.Value;
                                break;
                            case "fecha":
                                // Convert.ToDateTime also uses the current culture; an unparseable
                                // date aborts the whole method with null.
                                det.fecha = Convert.ToDateTime(attribute.Value);
                                break;
                            case "rfc":
                                det.rfc = attribute.Value;
                                break;
                            case "curp":
                                det.curp = attribute.Value;
                                break;
                            case "nombre":
                                det.nombre = attribute.Value;
                                break;
                            case "numseguridadsocial":
                                det.numSeguridadSocial = attribute.Value;
                                break;
                            case "importe":
                                det.importe = Convert.ToDouble(attribute.Value);
                                break;
                        }
                    }
                    ValesDeDespensaDET_infolist.Add(det);
                }//termina foreach.

                // Detalles is assigned only when at least one concept row was read.
                if(ValesDeDespensaDET_infolist.Count>0)
                {
                    ValesDeDespensa.Detalles = ValesDeDespensaDET_infolist;
                }//termina if.
            }
            catch (Exception)
            {
                return null;
            }

            // With no rows read, the method returns null even if the header was filled.
            if(ValesDeDespensa == null || ValesDeDespensa.Detalles.Count <= 0)
            {
                return null;
            }
            return ValesDeDespensa;
        }//termina GetComplementoValesDeDespensa

        /// <summary>
        /// Reads the fuel statement header only; it returns the item built from the last matching
        /// element, or null when none is found or reading fails.
        /// </summary>
        public CLS_EstadoDeCuentaCombustibleInfo GetEstadoDeCuentaCombustible(CLS_gMaestraInfo gMaestraInfo)
        {
            CLS_EstadoDeCuentaCombustibleInfo EstadoDeCuentaCombustibleItem = null;
            string xml = gMaestraInfo.XML;
            XmlDocument doc = new XmlDocument();
            try
            {
                doc.LoadXml(xml);
            }
            catch (Exception)
            {
                return null;
            }
            try
            {
                XmlNodeList EstadoDeCuentaCombustibleElements = null;
                // The ecc12 prefix is tried first; the ecc11 prefix is used only when no ecc12
                // element exists, so a document containing both reads only the ecc12 one.
                EstadoDeCuentaCombustibleElements = doc.GetElementsByTagName("ecc12:EstadoDeCuentaCombustible");
                if (EstadoDeCuentaCombustibleElements.Count == 0)
                {
                    EstadoDeCuentaCombustibleElements = doc.GetElementsByTagName("ecc11:EstadoDeCuentaCombustible");
                }
                foreach (XmlElement standarDeProcedenciaXmlElement in EstadoDeCuentaCombustibleElements)
                {
                    // A fresh item per element means only the last element's attributes survive
                    // the loop.
                    EstadoDeCuentaCombustibleItem = new CLS_EstadoDeCuentaCombustibleInfo();
                    foreach (XmlAttribute attribute in standarDeProcedenciaXmlElement.Attributes)
                    {
                        switch (attribute.Name.ToLower())
                        {
                            case "tipooperacion":
                                EstadoDeCuentaCombustibleItem.TipoOperacion = attribute.Value;
                                break;
                            case "numerodecuenta":
                                EstadoDeCuentaCombustibleItem.NumeroDeCuenta = attribute.Value;
                                break;
                            case "subtotal":
                                EstadoDeCuentaCombustibleItem.SubTotal = Convert.ToDouble(attribute.Value);
                                break;
                            case "total":
                                EstadoDeCuentaCombustibleItem.Total = Convert.ToDouble(attribute.Value);
                                // As with the voucher header, UUID is filled only when a total
                                // attribute exists.
                                EstadoDeCuentaCombustibleItem.UUID = gMaestraInfo.uuid;
                                break;
                        }
                    }
                }//termina foreach.

            }
            catch (Exception)
            {
                return null;
            }

            // Still null here when neither prefixed element was present.
            if (EstadoDeCuentaCombustibleItem == null)
            {
                return null;
            }
            return EstadoDeCuentaCombustibleItem;
        }//termina GetEstadoDeCuentaCombustible
    }
}
