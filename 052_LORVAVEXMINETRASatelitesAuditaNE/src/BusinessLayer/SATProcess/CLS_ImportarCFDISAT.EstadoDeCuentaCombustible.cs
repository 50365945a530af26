/*
 * Reads a fuel account statement complement from a stored CFDI XML string and maps its attributes
 * onto a CLS_EstadoDeCuentaCombustibleInfo. The XML is parsed first, then elements with the ecc12
 * prefix are searched, falling back to ecc11 only when none are found. Any parse or conversion
 * exception, or the absence of matching elements, yields null instead of a partially filled
 * object.
 */
using System;
using System.ServiceModel;
using System.Web.UI;
using System.Xml;
using LORVAVEX.Connector.SAT.Core.CFDiLib;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.MainApp;
using System.Windows.Forms;
using LORVAVEX.Connector.SAT.Core;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess;
using Oracle.ManagedDataAccess.Client;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.MainApp.Utils;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer.Sessions;
using System.Security.Cryptography;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess
{
    internal partial class CLS_ImportarCFDISAT
    {
        public CLS_EstadoDeCuentaCombustibleInfo GetEstadoDeCuentaCombustible(CLS_gMaestraInfo gMaestraInfo)
        {
            CLS_EstadoDeCuentaCombustibleInfo estadoDeCuentaCombustibleInfoTemp = null;

            string strXML = gMaestraInfo.XML;
            XmlDocument doc = new XmlDocument();
            try
            {
                doc.LoadXml(strXML);
            }
            catch (Exception ex)
            {
                return null;
            }

            try
            {
                // GetElementsByTagName matches the qualified name, so the prefix must appear in
                // the XML exactly as written here.
                XmlNodeList eccNodes = doc.GetElementsByTagName("ecc12:EstadoDeCuentaCombustible");

                if (eccNodes.Count == 0)
                {
                    eccNodes = doc.GetElementsByTagName("ecc11:EstadoDeCuentaCombustible");
                }

                // A new object is created for each element and assigned to the same variable, so
                // with several elements only the last one's values are returned.
                foreach (XmlNode eccnode in eccNodes)
                {
                    estadoDeCuentaCombustibleInfoTemp = new CLS_EstadoDeCuentaCombustibleInfo();

                    foreach (XmlAttribute eccAttribute in eccnode.Attributes)
                    {
                        // Attribute names are lowercased before matching, so SubTotal and subtotal
                        // both land here; any attribute not listed is ignored.
                        switch (eccAttribute.Name.ToLower())
                        {

                            case "tipooperacion":
                                estadoDeCuentaCombustibleInfoTemp.TipoOperacion = eccAttribute.Value;
                                break;
                            case "numerodecuenta":
                                estadoDeCuentaCombustibleInfoTemp.NumeroDeCuenta = eccAttribute.Value;
                                break;
                            case "subtotal":
                                estadoDeCuentaCombustibleInfoTemp.SubTotal = Convert.ToDouble(eccAttribute.Value);
                                break;
                            case "total":
                                estadoDeCuentaCombustibleInfoTemp.Total= Convert.ToDouble(eccAttribute.Value);
                                // The UUID comes from the master record and is set only when a
                                // total attribute exists, so an element without one leaves UUID
                                // unset.
                                estadoDeCuentaCombustibleInfoTemp.UUID = gMaestraInfo.uuid;
                                break;

                        }
                    }
                }
            }
            catch (Exception ex)
            {
                return null;
            }

            // Null here means neither an ecc12 nor an ecc11 element was found.
            if (estadoDeCuentaCombustibleInfoTemp == null)
            {
                return null;
            }


            return estadoDeCuentaCombustibleInfoTemp;
        }

    }
}
