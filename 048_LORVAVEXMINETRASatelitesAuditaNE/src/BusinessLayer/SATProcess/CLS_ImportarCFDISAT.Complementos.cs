/*
 * Reads two CFDI complements from the XML text held in a CLS_gMaestraInfo and maps them to entity
 * objects: food voucher statements (ValesDeDespensa with its Concepto lines) and fuel account
 * statements (EstadoDeCuentaCombustible). Both methods parse the XML into an XmlDocument, find
 * elements by their prefixed tag name, then walk each attribute and copy its value to a property
 * by matching the lowercased attribute name. A parse or conversion failure is swallowed and turned
 * into a null result, so callers must read null as "complement absent or unreadable". The two
 * methods share no state and can be called in any order.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess
{
    internal partial class CLS_ImportarCFDISAT
    {
        /// <summary>
        /// Returns the voucher header with its detail lines, or null when the XML cannot be parsed,
        /// a number or date fails to convert, or there is no valesdedespensa:Conceptos element,
        /// because the null lookup then throws inside the try and is caught.
        /// </summary>
        public CLS_ValesDeDespensa_Info GetComplementoValesDeDespensa(CLS_gMaestraInfo gMaestraInfo)
        {
            var result = new CLS_ValesDeDespensa_Info();
            var detalles = new List<CLS_ValesDeDespensaDET_Info>();
            // Lectura del Xml - Carga
            string xml = gMaestraInfo.XML;

            XmlDocument document = new XmlDocument();
            try
            {
                // LoadXml throws on malformed or empty text, and that case returns null before any
                // mapping is attempted.
                document.LoadXml(xml);
            }
            catch (Exception)
            {
                return null;
            }
            try
            {
                // GetElementsByTagName matches the qualified name, so only elements written with
                // the valesdedespensa prefix are found; if there are several, each one overwrites
                // the header values set by the one before it.
                foreach (XmlNode nodoValesDeDespensa in document.GetElementsByTagName("valesdedespensa:ValesDeDespensa"))
                {
                    //Obtiene el node
                    foreach (XmlAttribute nodeValidate in nodoValesDeDespensa.Attributes)
                    //Busca el atributo
                    {
                        // Lowercasing makes the match case-insensitive: an attribute named
                        // TipoOperacion or tipoOperacion reaches the tipooperacion case.
                        // Attributes not listed here are ignored.
                        switch (nodeValidate.Name.ToLower())
                        {
                            case "version":
                                {
                                    result.version = (Convert.ToDouble(nodeValidate.Value));
                                }
                                break;
                            case "tipooperacion":
                                {
                                    result.tipoOperacion = (nodeValidate.Value);
                                }
                                break;
                            case "registropatronal":
                                {
                                    result.registroPatronal = (nodeValidate.Value);
                                }
                                break;
                            case "numerodecuenta":
                                {
                                    result.numeroDeCuenta = (nodeValidate.Value);
                                }
                                break;
                            case "total":
                                {
                                    result.total = Convert.ToDouble(nodeValidate.Value);
                                    // The UUID is copied from gMaestraInfo only in the total case,
                                    // so a header without a total attribute gets no UUID.
                                    result.UUID = gMaestraInfo.uuid;
                                }
                                break;
                        }
                    }
                }
                // Cargamos lso de valesdedespensa
                var nodeConceptos = (XmlElement)document.GetElementsByTagName("valesdedespensa:Conceptos")[0];
                // Only the first Conceptos element is searched, and each Concepto found beneath it
                // becomes one detail line.
                foreach (XmlNode item in nodeConceptos.GetElementsByTagName("valesdedespensa:Concepto"))
                {
                    // A new object is created for each Concepto so the lines stay independent. A
                    // Concepto with no recognized attributes still adds an empty line.
                    var detalle = new CLS_ValesDeDespensaDET_Info();

                    //Obtiene el node
                    foreach (XmlAttribute nodeValidate in item.Attributes)
                    //Busca el atributo
                    {
                        switch (nodeValidate.Name.ToLower())
                        {
                            case "identificador":
                                {
                                    detalle.identificador = (nodeValidate.Value);
                                }
                                break;
                            case "fecha":
                                {
                                    // Convert.ToDateTime also uses the current culture, so an
                                    // unreadable fecha sends control to the catch and the method
                                    // returns null.
                                    detalle.fecha = Convert.ToDateTime(nodeValidate.Value);
                                }
                                break;
                            case "rfc":
                                {
                                    detalle.rfc = (nodeValidate.Value);
                                }
                                break;
                            case "curp":
                                {
                                    detalle.curp = (nodeValidate.Value);
                                }
                                break;
                            case "nombre":
                                {
                                    detalle.nombre = (nodeValidate.Value);
                                }
                                break;
                            case "numseguridadsocial":
                                {
                                    detalle.numSeguridadSocial = (nodeValidate.Value);
                                }
                                break;
                            case "importe":
                                {
                                    detalle.importe = Convert.ToDouble(nodeValidate.Value);
                                }
                                break;
                        }
                    }
                    detalles.Add(detalle);
                }
                // Detalles is assigned only when at least one line was read. Otherwise the result
                // keeps the entity's own default.
                if (detalles.Count > 0)
                {
                    result.Detalles = detalles;
                }
            }
            catch (Exception)
            {
                return null;
            }

            if (result == null || result.Detalles.Count <= 0)
            {
                return null;
            }

            return result;
        }

        /// <summary>
        /// Obtiene el complemento EstadoDeCuentaCombustible y se piasa a la entidad CLS_EstadoDeCuentaCombustibleInfo
        /// </summary>
        /// <param name="gMaestraInfo">Entidad con el XML</param>
        /// <returns></returns>
        public CLS_EstadoDeCuentaCombustibleInfo GetEstadoDeCuentaCombustible(CLS_gMaestraInfo gMaestraInfo)
        {
            // The result starts as null, so a document with no fuel statement element falls
            // through to the null return at the end.
            CLS_EstadoDeCuentaCombustibleInfo result = null;
            // Lectura del Xml - Carga
            string xml = gMaestraInfo.XML;

            XmlDocument document = new XmlDocument();
            try
            {
                document.LoadXml(xml);
            }
            catch (Exception)
            {
                return null;
            }
            try
            {
                XmlNodeList nodoEDCC;
                // The ecc12 prefix is tried first. The ecc11 prefix is searched only when no ecc12
                // element exists, so a document that holds both yields only the ecc12 data.
                nodoEDCC = document.GetElementsByTagName("ecc12:EstadoDeCuentaCombustible");

                if (nodoEDCC.Count == 0)
                {
                    nodoEDCC = document.GetElementsByTagName("ecc11:EstadoDeCuentaCombustible");
                }
                foreach (XmlNode nodeEstadoDeCuentaCombustible in nodoEDCC)
                {
                    // A new object is created for each matching element, so when several elements
                    // match, only the values of the last one are returned.
                    result = new CLS_EstadoDeCuentaCombustibleInfo();
                    //Obtiene el node
                    foreach (XmlAttribute nodeValidate in nodeEstadoDeCuentaCombustible.Attributes)
                    //Busca el atributo
                    {
                        //TipoOperacion: Atributo requerido 
                        //para expresar el valor del objeto ya sea: alta, baja o cambio.
                        switch (nodeValidate.Name.ToLower())
                        {
                            case "tipooperacion":
                                {
                                    result.TipoOperacion = (nodeValidate.Value);
                                }
                                break;
                            //NumeroDeCuenta: Atributo requerido 
                            //para expresar el número de cuenta que le asigna la institución bancaria a la 
                            //empresa emisora.
                            case "numerodecuenta":
                                {
                                    result.NumeroDeCuenta = (nodeValidate.Value);
                                }
                                break;
                            //Subtotal: Atributo requerido 
                            //para representar la suma de los importes antes de descuentos e impuesto.
                            case "subtotal":
                                {
                                    // A value that fails to convert throws into the catch below,
                                    // which returns null and discards everything already mapped.
                                    result.SubTotal = Convert.ToDouble(nodeValidate.Value);
                                }
                                break;
                            //Total: Atributo requerido 
                            //para representar la suma del subtotal, menos los descuentos aplicables, más los impuestos
                            //federales trasladados, menos los impuestos federales retenidos y más los impuestos locales
                            //trasladados, menos los impuestos locales retenidos.
                            case "total":
                                {
                                    result.Total = Convert.ToDouble(nodeValidate.Value);
                                    // As in the voucher method, the UUID is set only when a total
                                    // attribute is present.
                                    result.UUID = gMaestraInfo.uuid;
                                }
                                break;
                        }
                    }
                }
            }
            catch (Exception)
            {
                return null;
            }

            // The result is still null here only when no element matched either prefix.
            if (result == null)
            {
                return null;
            }
            return result;
        }
    }
}
