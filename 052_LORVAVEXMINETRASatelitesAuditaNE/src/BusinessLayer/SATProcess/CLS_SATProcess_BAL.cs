/*
 * Checks the CFDI XML rows stored for a year, and optionally a month, against a status service,
 * and updates each matching master record when its cancelled flag disagrees with the returned
 * status. Progress is shown in a DevExpress wait form, so LoadingSplash must be assigned before
 * ValidarXMLSAT is called. The data layer supplies the rows. The Guardata business classes fetch
 * and save the master record for each UUID. CreateTablesSATProcess and IsXMLValid stand apart: one
 * runs an embedded SQL table script, and the other reads a file and strips its addenda node.
 */
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess
{
    using System;
    using System.Data;
    using System.IO;
    using System.Xml;
    using DevExpress.XtraSplashScreen;
    using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL;
    using LORVAVEX.MINETRA.Satelites.AuditaNET.Core;
    using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATProcess;
    using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
    using LORVAVEX.MINETRA.Satelites.Guardata.Core;
    using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
    using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
    using static LORVAVEX.EVRERA.GLOBAL;

    public class CLS_SATProcess_BAL
    {

        /// <summary>
        /// Runs the embedded table script against CONFIG.CONN_STRING_BOOK; any exception is
        /// swallowed, so the caller gets no result either way.
        /// </summary>
        public void CreateTablesSATProcess()
        {
            try
            {
                SQLDisconectedSchema.ExecuteNonQuery(Properties.Resources.script_SATProcessTABLES, CONFIG.CONN_STRING_BOOK);
            }
            catch
            {
            }
        }

        /// <summary>
        /// Must be set through LoadingSplash before ValidarXMLSAT runs; if it is null, the first
        /// access throws and the catch rethrows it wrapped.
        /// </summary>
        private SplashScreenManager mLoadingSplash;

        public SplashScreenManager LoadingSplash
        {
            get => mLoadingSplash;
            set => mLoadingSplash = value;
        }

        /// <summary>
        /// Returns true when the file text is non-empty and removing its addenda node does not
        /// throw; empty text or any exception gives false, and no schema check is made.
        /// </summary>
        public static bool IsXMLValid(string FullFileName)
        {
            try
            {
                CLS_ComprobanteInfo Comprobante = new CLS_ComprobanteInfo();
                CLS_IoXMLBAL GestorXML = new CLS_IoXMLBAL();

                Comprobante.CFDXML = GestorXML.ReadTextFile(FullFileName);
                if (!string.IsNullOrEmpty(Comprobante.CFDXML))
                {
                    GestorXML.RemoveAddendaNode(Comprobante);
                }
                else
                {
                    return false;
                }
                return true;
            }
            catch
            {
                return false;
            }
        }

        public void ValidarXMLSAT(int anio, int mes)
        {
            try
            {

                // Showing only when hidden lets a wait form that is already open be reused without
                // a second ShowWaitForm call.
                if (!LoadingSplash.IsSplashFormVisible)
                {
                    LoadingSplash.ShowWaitForm();
                }
                LoadingSplash.SetWaitFormCaption($"CFDI año: {anio}");
                // The month description is set only for a positive month; zero or a negative month
                // leaves the description as it was.
                if (mes > 0)
                {
                    LoadingSplash.SetWaitFormDescription($"Buscando mes: {mes}");
                }

                int totalc = 0;
                int total = 0;
                int h = 0;
                CLS_SATProcess_DAL dalSAT = new CLS_SATProcess_DAL();
                DataTable xmlSAT = new DataTable();
                // Each row is read by the columns UUIDSAT, XMLSAT, RFCEMISORSAT, RFCRECEPTORSAT
                // and TOTALSAT; if any is missing, the indexer throws and the whole run stops.
                xmlSAT = dalSAT.getDataXML(anio, mes);

                CLS_ComprobanteBAL anteSAT = new CLS_ComprobanteBAL();

                foreach (DataRow r in xmlSAT.Rows)
                {
                    h++;
                    // The counter is 1-based, so the third of ten rows shows "Validando 3 de 10".
                    LoadingSplash.SetWaitFormCaption($"Validando {h} de {xmlSAT.Rows.Count}");

                    CLS_gMaestraInfo gMaestra = new CLS_gMaestraInfo();
                    CLS_gMaestraSATFieldNames fields = new CLS_gMaestraSATFieldNames();
                    CLS_gMaestraSAT_BAL gMaestraSAT_BAL = new CLS_gMaestraSAT_BAL();

                    // The master record is looked up by the row's UUID and later saved back
                    // through the same instance.
                    gMaestra = gMaestraSAT_BAL.GetEntityObjectByUUID(r["UUIDSAT"].ToString(), "");

                    bool cancelado = true;

                    #region Remover addenda

                    XmlDocument doc = new XmlDocument();
                    DataSet ds = new DataSet();
                    // Malformed XML throws here, which ends the loop for all remaining rows
                    // through the outer catch.
                    doc.LoadXml(r["XMLSAT"].ToString());

                    CLS_AddendaBAL addendaBAL = new CLS_AddendaBAL();
                    XmlNode addendaNode = addendaBAL.GetAddendaNode(doc.InnerXml);

                    XmlNodeReader nodeReader;
                    if (addendaNode != null)
                    {
                        XmlNode parentNode = addendaNode.ParentNode;
                        XmlDocument parentDoc = parentNode.OwnerDocument;

                        var removedNode = parentNode.RemoveChild(addendaNode);

                        using (XmlTextWriter w = new XmlTextWriter(new StringWriter()))
                        {
                            parentDoc.WriteTo(w);
                        }

                        nodeReader = new XmlNodeReader(parentNode);
                    }
                    else
                    {
                        nodeReader = new XmlNodeReader(doc);
                    }

                    #endregion Remover addenda



                    string result = anteSAT.EstatusAnteSAT(r["RFCEMISORSAT"].ToString(), r["RFCRECEPTORSAT"].ToString(), Convert.ToDouble(r["TOTALSAT"].ToString()), r["UUIDSAT"].ToString());

                    // Any status other than VIGENTE or CANCELADO is counted and leaves the master
                    // record untouched.
                    if (result != "VIGENTE" && result != "CANCELADO")
                    {
                        total++;
                    }

                    if (result == "VIGENTE" || result == "CANCELADO" )
                    {
                        // cancelado ends up true for VIGENTE and false for CANCELADO.
                        cancelado = result == "VIGENTE" ? true : false;

                        if (!cancelado)
                        {
                            totalc++;
                        }
                        // An update is made only when the stored flag disagrees with the status:
                        // for VIGENTE (cancelado true) with a stored Cancelado of true, !true !=
                        // true holds, so Cancelado becomes false and Informacion becomes
                        // "Documento Válido".
                        if (!gMaestra.Cancelado != cancelado)
                        {
                            gMaestra.Cancelado = !cancelado;
                            gMaestra.Informacion = cancelado ? "Documento Válido" : "Cancelado";
                            // The wait form description changes only when the save reports
                            // success.
                            if (gMaestraSAT_BAL.CancelOnSatellite(gMaestra, fields))
                            {
                                LoadingSplash.SetWaitFormDescription(cancelado ? $"Validando UUID {r["UUIDSAT"].ToString()}" : $"Cancelando UUID {r["UUIDSAT"].ToString()}");

                            }
                        }
                    }
                }
                // Closed here on success; the catch closes it after a failure.
                if (LoadingSplash.IsSplashFormVisible)
                {
                    LoadingSplash.CloseWaitForm();
                }
            }
            catch (Exception message)
            {
                // The null check is needed here because the failure being handled may be
                // LoadingSplash itself being null.
                if (LoadingSplash != null && LoadingSplash.IsSplashFormVisible)
                {
                    LoadingSplash.CloseWaitForm();
                }

                // Only the message text is carried over, prefixed with the method name; the
                // original exception is not attached as the inner exception.
                throw new Exception($"ValidarXMLSAT: {message.Message}");
            }
        }
    }
}
