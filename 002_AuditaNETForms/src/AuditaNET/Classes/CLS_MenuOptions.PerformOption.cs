/*
 * Takes a menu option key in OptionKeys and a list of string parameters in m_ParameterList, and
 * starts the matching screen, report or process. First the full list goes to
 * ChangeConfig99Connection, and then one entry containing "[ProjectId=" is removed from it. After
 * that a single switch on OptionKeys picks the work. Most cases build a form, set its properties
 * from positional list entries and pass it to performForm; others call a perform method with the
 * list or one converted value. Many cases call VerifySelectProject before doing anything. Within
 * the switch, parameter entries are positional strings: "1" usually turns a flag on, numeric text
 * is converted with Convert, and an "AUTOSTART" substring anywhere in the list marks automatic
 * runs.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

using LORVAVEX.MINETRA.WinForms.Common;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;

using AuditaNET.Forms;
using AuditaNET.Forms.ERP;
using AuditaNET.Forms.SATProcess;
using AuditaNET.Forms.SATWSProcess;
using AuditaNET.Forms.Utilerias;
using AuditaNET.Forms.Paper;
using AuditaNET.Forms.Dalnolio;
using AuditaNET.Forms.FenreVik;
using AuditaNET.Forms.EvveTra;

namespace AuditaNET.Classes
{
    public partial class CLS_MenuOptions : BaseMenuOptions
    {

        /// <summary>
        /// Returns nothing and reads OptionKeys and m_ParameterList without setting them, so each
        /// case's result is a side effect such as a form, a dialog, an exception or a call into a
        /// process class.
        /// </summary>
        public override void PerformOption()
        {
            // This receives the list before the ProjectId entry is removed, so it still sees that
            // entry. Moving the call below the removal would hide that entry from it.
            this.ChangeConfig99Connection(m_ParameterList);

            // A null or empty list skips the removal, and the switch below still runs.
            if (m_ParameterList != null)
            {
                if (m_ParameterList.Count > 0)
                {
                    // Find returns the first entry containing the marker anywhere in its text, or
                    // null when none does. Only that first match is removed, so a second
                    // "[ProjectId=" entry would stay in the list.
                    var parametro = m_ParameterList.Find(x => x.Contains("[ProjectId="));
                    if (parametro != null && !string.IsNullOrEmpty(parametro))
                    {
                        // Removing the entry shifts every later entry down by one. All positional
                        // reads in the switch use the shortened list, so for ["[ProjectId=5]",
                        // "1"] the cases see "1" at index 0.
                        m_ParameterList.Remove(parametro);
                    }
                }
            }

            // A string switch compares ordinally and is case-sensitive, so "anaa" matches nothing.
            // Any key not listed reaches default and does nothing.
            switch (OptionKeys)
            {
                case "ANAA":
                    performBrwoser();
                    break;
                case "ANAB":
                    // ANAB and ANAB3 pass the whole remaining list to their handlers, while ANAB2
                    // takes no parameters.
                    this.performComprobantesImportados_Generico(m_ParameterList);
                    break;
                case "ANAB2":
                    performComprobantesImportados2();
                    break;
                case "ANAB3":
                    this.performComprobantesImportados_Impuestos(m_ParameterList);
                    break;
                case "ANAC":
                    this.PerformCompanyConfig();
                    break;
                case "ANAD":
                    performGeneralConfig();
                    break;
                case "ANAE":
                    this.PerformBookVerification(m_ParameterList);
                    break;
                case "ANAF":
                    performBitacora();
                    break;
                case "ANAG":
                    this.performChartForm();
                    break;
                // With a non-null list, index 0 is read without a count check, so the list must
                // then hold at least one entry. A null list makes the call with null instead.
                case "ANAH":
                    if (m_ParameterList != null)
                    {
                        performImportXML(m_ParameterList[0]);
                    }
                    else
                    {
                        performImportXML(null);
                    }
                    break;
                case "ANAI":
                    // Each form case creates a new instance at the moment of the call and hands it
                    // to performForm.
                    performForm(new AuditaNET.Forms.xANR110014New());
                    break;
                case "ANAI2":
                    // The project check runs before the form is created and configured.
                    VerifySelectProject(m_ParameterList);
                    AuditaNET.Forms.xANR110015 ANAI2 = new AuditaNET.Forms.xANR110015();

                    // The connection string comes from the global configuration. It is set before
                    // performForm so the form already has it.
                    ANAI2.StringConnection = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString;
                    if (m_ParameterList != null)
                    {
                        if (m_ParameterList.Count > 0)
                        {
                            // Only the exact text "1" turns on automatic mail; any other value
                            // leaves the form's default.
                            if (m_ParameterList[0] == "1")
                            {
                                ANAI2.sendMailAuto = true;
                            }
                            // Index 1 is read only when the list has a second entry. An empty
                            // string skips the day count, and a non-numeric value throws
                            // FormatException from Convert.ToInt32.
                            if (m_ParameterList.Count > 1 && m_ParameterList[1] != "")
                            {
                                ANAI2.NumeroDias = Convert.ToInt32(m_ParameterList[1]);
                            }
                        }
                    }

                    performForm(ANAI2);
                    break;
                case "ANAI3":
                    performForm(new AuditaNET.Forms.xANR110314());
                    break;
                case "ANAJ":
                    this.performBitacoraCompany();
                    break;
                case "ANAK":
                    this.performSuppliers();
                    break;
                case "ANAM":
                    this.performClients();
                    break;
                case "ANAN":
                    this.performProducts();
                    break;
                case "ANAÑ":
                    performSupplierProducts();
                    break;
                case "ANAO":
                    performTrabajadorProducts();
                    break;
                case "ANAP":
                    this.performTrabajador();
                    break;
                case "ANAQ":
                    this.perform500Plus();
                    break;
                case "ANAQ2":
                    // A non-null list must hold at least seven entries, because indices 0 through
                    // 6 are read with no count check. A null list sends seven nulls.
                    if (m_ParameterList != null)
                        perform500PlusFechas(m_ParameterList[0], m_ParameterList[1], m_ParameterList[2], m_ParameterList[3], m_ParameterList[4], m_ParameterList[5], m_ParameterList[6]);
                    else
                        perform500PlusFechas(null, null, null, null, null, null, null);
                    break;
                case "ANAR":
                    this.performCube();
                    break;
                case "ANAS":
                    performClientes8020();
                    break;
                case "ANAT":
                    performProveedores8020();
                    break;
                case "ANAU":
                    performVentas();
                    break;
                case "ANAV":
                    performCompras();
                    break;
                case "ANAW":
                    performIngresoVsEgreso();
                    break;
                case "ANAX":
                    this.performVentasProductos();
                    break;
                case "ANAY":
                    performComprasProductos();
                    break;
                case "ANAZ":
                    // This reads the ParameterList property rather than the m_ParameterList field,
                    // and reads index 0 with no null or count check.
                    performComprobante(ParameterList[0]);
                    break;
                case "ANBB":
                    performProductosAnual();
                    break;
                case "ANBC":
                    performClientProductSubset();
                    break;
                case "ANBD":
                    performSupplierProductSubset();
                    break;
                case "ANBE":
                    performImportarPolizas();
                    break;
                case "ANBF":
                    PerformConfigFIEL();
                    break;
                case "xANC220010":
                    PerformMenuRestricciones();
                    break;
                case "SavePDF":
                    // SavePDF also reads from the ParameterList property and needs at least four
                    // entries there.
                    PerformSavePDF(ParameterList[0], ParameterList[1], ParameterList[2], ParameterList[3]);
                    break;
                case "CANBG":
                    PerformMenuConfPaper();
                    break;
                case "CANBH":
                    PerformMenuReportesPaper();
                    break;
                case "CANBI":
                    PerformMenuFiltrosPaper();
                    break;
                case "CANBJ":
                    // Unlike ANAH and ANBI, a null list here calls nothing at all rather than
                    // passing null.
                    if (m_ParameterList != null)
                    {
                        PerformMenuImportacionB2BPaper(m_ParameterList[0]);
                    }
                    break;
                case "CANBK":
                    if (m_ParameterList != null)
                    {
                        PerformMenuImportacionPaper(m_ParameterList[0]);
                    }
                    break;
                case "CANBL":
                    PerformBookVerificationPaper();
                    break;
                case "CANBM":
                    PerformConfAutomatica();
                    break;
                case "ANBH":
                    PerformAsignarClavesProductosSinClasificar();
                    break;
                case "CANBN":
                    PerformFitrosNuevos();
                    break;
                case "CANBO":
                    PerformMenuImportarExcelPaper();
                    break;
                // ANBG uses the same pattern: it reads index 0 only for a non-null list and does
                // nothing otherwise.
                case "ANBG":
                    if (m_ParameterList != null)
                    {
                        PerformNominaXTrabajador(m_ParameterList[0]);
                    }
                    break;
                case "ANBI":
                    if (m_ParameterList != null)
                    {
                        performImportTXT(m_ParameterList[0]);
                    }
                    else
                    {
                        performImportTXT(null);
                    }
                    break;
                case "CANBP":
                    ExecuteProjectSwitchForm();
                    break;
                case "CANBQ":
                    PerformPlantillasPaper();
                    break;
                case "ANBJ":
                    PerformUpdatePaymentId();
                    break;
                case "ANBK":
                    PerformReporteResultados();
                    break;
                case "ANBL":
                    VerifySelectProject(m_ParameterList);
                    // The project check runs first, and then the whole list is passed on.
                    PerformSATProcess(m_ParameterList);
                    break;
                case "ANBM":
                    VerifySelectProject(m_ParameterList);
                    if (m_ParameterList != null && m_ParameterList.Count > 0)
                    {
                        // The instance is built from the integer at index 0 and never stored or
                        // called again, so only its constructor runs. Non-numeric text throws
                        // FormatException.
                        CLS_DownloadCFDIs nCLS_DownloadCFDIsID = new CLS_DownloadCFDIs(Convert.ToInt32(m_ParameterList[0]));
                    }
                    break;
                case "ANBN":
                    VerifySelectProject(m_ParameterList);
                    if (m_ParameterList != null && m_ParameterList.Count > 1)
                    {
                        CLS_ImportarCFDISATv2 cls_ImportarCFDISATv2 = new CLS_ImportarCFDISATv2(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString);
                        // The guard ensures both entries read here are present.
                        cls_ImportarCFDISATv2.ImportWeb(Convert.ToInt32(m_ParameterList[0]), Convert.ToInt32(m_ParameterList[1]));
                    }
                    break;
                case "ANBO":
                    VerifySelectProject(m_ParameterList);
                    if (m_ParameterList != null && m_ParameterList.Count > 1)
                    {
                        // Like the web import above, this reads index 1 after checking for at
                        // least two entries.
                        PerformShowImportResults(Convert.ToInt32(m_ParameterList[0]), Convert.ToInt32(m_ParameterList[1]));
                    }
                    break;
                case "ANBP":
                    VerifySelectProject(m_ParameterList);
                    if (m_ParameterList != null && m_ParameterList.Count > 0)
                    {
                        // Index 0 is already a string, and the guard makes sure it exists before
                        // it is read.
                        PerformShowCancelledResults(m_ParameterList[0].ToString());
                    }
                    break;
                case "CANBR":
                    PerformBandejaCorreosPaper();
                    break;
                case "ANBQ":
                    VerifySelectProject(m_ParameterList);
                    // ANBQ, ANBQ_TEST and ANBQI share this method and differ only in its two
                    // booleans: false/false here, true/false for ANBQ_TEST and false/true for
                    // ANBQI.
                    PerformSATProcessCancelled(m_ParameterList, false, false);
                    break;
                case "ANBQ_TEST":
                    VerifySelectProject(m_ParameterList);
                    PerformSATProcessCancelled(m_ParameterList, true, false);
                    break;
                case "ANBQ2":
                    VerifySelectProject(m_ParameterList);
                    // ANBQ2 uses a separate method that takes only the list.
                    PerformSATProcessCancelledByDownload(m_ParameterList);
                    break;
                case "ANBQI":
                    VerifySelectProject(m_ParameterList);
                    PerformSATProcessCancelled(m_ParameterList, false, true);
                    break;
                case "ANVS":
                    VerifySelectProject(m_ParameterList);
                    // Count is read with no null check, so this case needs a non-null list. One
                    // entry sends 0 as the second argument. Two or more convert index 1. An empty
                    // list calls nothing.
                    if (m_ParameterList.Count == 1)
                    {
                        PerformSATProcessValidarSAT(Convert.ToInt32(m_ParameterList[0]), 0);
                    }
                    else if (m_ParameterList.Count > 1)
                    {
                        PerformSATProcessValidarSAT(Convert.ToInt32(m_ParameterList[0]), Convert.ToInt32(m_ParameterList[1]));
                    }
                    break;
                case "CANBS":
                    PerformBitacoraPaper();
                    break;
                case "CDRSAT":
                    // A data-layer object is created directly and its routine is called. No list
                    // entry is read.
                    LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Paper.CLS_Paper_DAL paperDal = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Paper.CLS_Paper_DAL();
                    paperDal.FnCorregirDuplicidadDocRel();
                    break;
                case "ANBR":
                    // ANBR and ANBRSIBSA both pass the list to different handlers.
                    performComprobantesImportadosConEstatus(m_ParameterList);
                    break;
                case "ANBRSIBSA":
                    performComprobantesImportadosConEstatusZENSANIA(m_ParameterList);
                    break;
                case "CANBT":
                    PerformEliminarRegSAP();
                    break;
                case "ANBS":
                    performResumenAnualPagos(m_ParameterList);
                    break;
                case "ANBS2":
                    performResumenAnualPagos2(m_ParameterList);
                    break;
                case "ANBV":
                    performReporteRecibosDuplicados();
                    break;
                case "ANBW":
                    performReporteNomiExcel();
                    break;
                case "ANBX":
                    performPagosProveedoresSubset();
                    break;
                case "ANBY":
                    performPagosClientesSubset();
                    break;
                case "ANBZ":
                    // Index 0 is read and converted with no null or count check.
                    PerformShowImportResultsFromBook(Convert.ToInt32(m_ParameterList[0]));
                    break;
                case "ANCA":
                    PerformBitacoraDescargas();
                    break;
                case "VERPAGO":
                    if (m_ParameterList != null && m_ParameterList.Count > 0)
                    {
                        // Like the VER and EXPORTAR cases below, this reads index 0 only when the
                        // list is non-null and not empty, and otherwise does nothing.
                        PerformVerPDFPago(m_ParameterList[0].ToString());
                    }
                    break;
                case "VERFACTURA":
                    if (m_ParameterList != null && m_ParameterList.Count > 1)
                    {
                        // Index 1 is converted to an integer, so it must hold numeric text. With
                        // fewer than two entries nothing is called.
                        VerFacturas(m_ParameterList[0].ToString(), Convert.ToInt32(m_ParameterList[1].ToString()));
                    }
                    break;
                case "VERXML":
                    if (m_ParameterList != null && m_ParameterList.Count > 0)
                    {
                        PerformViewXMLByUuid(m_ParameterList[0].ToString());
                    }
                    break;
                case "VERXMLPAGOS":
                    if (m_ParameterList != null && m_ParameterList.Count > 0)
                    {
                        PerformVerXMLPago(m_ParameterList[0].ToString());
                    }
                    break;
                case "EXPORTARXMLPAGOS":
                    if (m_ParameterList != null && m_ParameterList.Count > 0)
                    {
                        // The _SID variant below passes the same value as the second argument
                        // instead. For ["ABC"], this case calls ("ABC", "") and
                        // EXPORTARXMLPAGOS_SID calls ("", "ABC").
                        PeformDescargarXML(m_ParameterList[0].ToString(), "");
                    }
                    break;
                case "EXPORTARXMLPAGOS_SID":
                    if (m_ParameterList != null && m_ParameterList.Count > 0)
                    {
                        PeformDescargarXML("", m_ParameterList[0].ToString());
                    }
                    break;
                case "EXPORTARPDFPAGOS":
                    if (m_ParameterList != null && m_ParameterList.Count > 0)
                    {
                        // The PDF export pair follows the same rule: without _SID the value goes
                        // first, and with _SID it goes second, with "" in the other slot.
                        PeformDescargarPDF(m_ParameterList[0].ToString(), "");
                    }
                    break;
                case "EXPORTARPDFPAGOS_SID":
                    if (m_ParameterList != null && m_ParameterList.Count > 0)
                    {
                        PeformDescargarPDF("", m_ParameterList[0].ToString());
                    }
                    break;
                case "ANCB":
                    PerformSATProcessWithRFC(m_ParameterList);
                    break;
                case "ANCC":
                    // The key itself is passed, and inside this case it is always "ANCC".
                    PerformParamAuditaNet(OptionKeys);
                    break;
                case "ANCF":
                    // ANCF passes the list on unchanged, with no project check first.
                    PerformRetryImport(m_ParameterList);
                    break;
                case "ANCD":
                    performPagosEmitidosGuardata();
                    break;
                case "ANCE":
                    performPagosrecibidosGuardata();
                    break;
                case "ANCG":
                    performComprobantesCancelados(m_ParameterList);
                    break;
                case "RPAPER":
                    if (m_ParameterList != null && m_ParameterList.Count > 1)
                    {
                        // Both indices are read after checking that the list has at least two
                        // entries.
                        CorregirPaper(Convert.ToInt32(m_ParameterList[0]), Convert.ToInt32(m_ParameterList[1]));
                    }
                    break;
                case "ANCH":
                    performgAgrupacionesSAT();
                    break;
                case "ANCI":
                    performForm(new AuditaNET.Forms.xANR110114());
                    break;
                case "ANCJ":
                    // Here the project check runs only when parameters are present. With a null or
                    // empty list the case throws instead of checking the project.
                    if (m_ParameterList != null && m_ParameterList.Count > 0)
                    {
                        VerifySelectProject(m_ParameterList);
                        performArticulo69Persolizado(m_ParameterList);
                    }
                    else
                    {
                        // The message names the missing parameter and gives a usage example. The
                        // exception leaves PerformOption uncaught here.
                        throw new Exception("Se espera el parametro para saber si ejecutar articulo 69 o 69B. Ejemplo: USR PASS ANCJ 0");
                    }
                    break;
                case "ANCJ2":
                    if (m_ParameterList != null && m_ParameterList.Count > 0)
                    {
                        // ANCJ2 repeats the ANCJ guard and throws the same kind of exception with
                        // its own usage text.
                        VerifySelectProject(m_ParameterList);
                        performArticulo69Persolizado2(m_ParameterList);
                    }
                    else
                    {
                        throw new Exception("Se espera el parametro para saber si ejecutar articulo 69 o 69B. Ejemplo: USR PASS ANCJ2 0");
                    }
                    break;
                case "ANCK":
                    // Unlike ANCJ, a missing list here calls nothing and shows no message.
                    if (m_ParameterList != null && m_ParameterList.Count > 0)
                    {
                        performArticulo69And69BConcentrado(m_ParameterList);
                    }
                    break;
                case "ANCL":
                    performConfigurarXMLConcentrado();
                    break;
                case "ANCM":
                    VerifySelectProject(m_ParameterList);
                    // The SATWS cases below also run the project check and then pass the list
                    // through.
                    performEnvioSolicitud(m_ParameterList);
                    break;
                case "ANCN":
                    performMonitorSAT(m_ParameterList);
                    break;
                case "ANCO":
                    VerifySelectProject(m_ParameterList);
                    performDecargaSATWS(m_ParameterList);
                    break;
                case "ANCP":
                    VerifySelectProject(m_ParameterList);
                    performResumenSATWS(m_ParameterList);
                    break;
                case "ANCQ":
                    performForm(new xANC650010());
                    break;
                case "ANCR":
                    if (m_ParameterList != null && m_ParameterList.Count > 0)
                    {
                        performArticulo69And69BHistorial(m_ParameterList);
                    }
                    break;
                case "ANCS":
                    performImportaMetadata();
                    break;
                case "ANCT":
                    VerifySelectProject(m_ParameterList);
                    performAnalysisMetadata(m_ParameterList);
                    break;
                case "ANCU":
                    performForm(new xANC420010());
                    break;
                case "ANCV":
                    performForm(new xANC410010());
                    break;
                case "ANCX":
                    performDashBoardEmpresaVsSATAnual();
                    break;
                case "ANCY":
                    performForm(new AuditaNET.Forms.Graficas.xANR150010());
                    break;
                case "ANCZ":
                    performMonitorSATMultiempresa(m_ParameterList);
                    break;
                case "ANDA":
                    VerifySelectProject(m_ParameterList);
                    performDecargaIndividualSATWS(m_ParameterList);
                    break;
                case "ANDB":
                    VerifySelectProject(m_ParameterList);
                    performImportacionIndividualSATWS(m_ParameterList);
                    break;
                case "ANDC":
                    VerifySelectProject(m_ParameterList);
                    // Positions 0, 1 and 2 each turn on one flag only when they equal "1";
                    // otherwise the form defaults stand. For ["1", "0", "1", "AUTOSTART"],
                    // Multiempresa, SavePaymentsNotIssued and IsAutomatic become true and SaveLog
                    // is left alone.
                    xERP120010 ANDC = new xERP120010();
                    if (m_ParameterList != null)
                    {
                        if (m_ParameterList.Count > 0 && m_ParameterList[0] == "1")
                        {
                            ANDC.Multiempresa = true;
                        }
                        if (m_ParameterList.Count > 1 && m_ParameterList[1] == "1")
                        {
                            ANDC.SaveLog = true;
                        }
                        if (m_ParameterList.Count > 2 && m_ParameterList[2] == "1")
                        {
                            ANDC.SavePaymentsNotIssued = true;
                        }

                        if (m_ParameterList.Count > 0)
                        {
                            // Contains is a substring test, so any entry holding "AUTOSTART" at
                            // any position counts. That entry also fills a positional slot, where
                            // it never equals "1".
                            var parametro = m_ParameterList.FindAll(x => x.Contains("AUTOSTART"));

                            if (parametro.Count > 0)
                            {
                                ANDC.IsAutomatic = true;
                            }
                        }
                    }
                    performForm(ANDC);
                    break;
                case "ANDD":
                    VerifySelectProject(m_ParameterList);
                    PerformComplementosPagos(m_ParameterList);
                    break;
                case "ANDE":
                    this.performBitacoraCleaningAlert();
                    break;
                case "ANDF":
                    performCleanBitacora();
                    break;
                case "ANDG":
                    TestWSLorvavex();
                    break;
                case "ANDH":
                    TestWSSAT();
                    break;
                case "ANDI":
                    performForm(new xANU100011());
                    break;
                // ANDJ and ANRK share this branch and open the same form.
                case "ANDJ":
                case "ANRK":
                    performForm(new xANC510010());
                    break;
                case "ANDK":
                    performForm(new xANP100030());
                    break;
                case "ANDL":
                    performForm(new xANP100032());
                    break;
                case "ANDM":
                    performSubsetBitacoraExclusiones();
                    break;
                case "ANDN":
                    performSubsetBitacoraModificaciones();
                    break;
                case "ANDO":
                    performForm(new xANP100034());
                    break;
                case "ANDP":
                    performForm(new xANP100036());
                    break;
                case "ANDQ":
                    performForm(new xANP100038());
                    break;
                case "ANDR":
                    performUtileriaIndices(m_ParameterList);
                    break;
                case "ANDS":
                    performSubsetProveedores();
                    break;
                case "ANDT":
                    VerifySelectProject(m_ParameterList);
                    xANU210010 ANDT = new xANU210010();
                    // The form gets base.ParentForm as its MDI parent before performForm receives
                    // it. ANDT2 below does the same; the other form cases here do not set it.
                    ANDT.MdiParent = base.ParentForm;
                    performForm(ANDT);
                    break;
                case "ANDT2":
                    VerifySelectProject(m_ParameterList);
                    xANU210011 ANDT2 = new xANU210011();
                    ANDT2.MdiParent = base.ParentForm;
                    performForm(ANDT2);
                    break;
                case "ANDV":
                    performSubsetContactos();
                    break;
                case "ANDW":
                    performForm(new xERP100010());
                    break;
                case "ANDX":
                    performForm(new AuditaNET.Forms.xANR110214());
                    break;
                case "ANDY":
                    performForm(new xANC530010());
                    break;
                case "ANDZ":
                    performForm(new xANC520010());
                    break;
                case "ANEA":
                    // Index 0 is read and converted with no null or count check.
                    PerforImport_FenreVik(Convert.ToInt32(m_ParameterList[0]));
                    break;
                case "ANEB":
                    PerformSolicitudesAutomaticas();
                    break;
                case "ANEC":
                    performFindUUID(m_ParameterList);
                    break;
                case "ANED":
                    performFindUUIDWSCN(m_ParameterList);
                    break;
                case "ANEE":
                    PerformComprobantesAutoTimbrados();
                    break;
                case "ANEF":
                    performForm(new xANC600010());
                    break;
                case "ANEG":
                    performForm(new xANC620010());
                    break;
                case "ANEH":
                    performFindUUIDWS(m_ParameterList);
                    break;
                case "ANEI":
                    PerformSolicitudesAutomaticasWS();
                    break;
                case "TEST":
                    CLS_ImportarCFDISAT clsIc3 = new CLS_ImportarCFDISAT();
                    // No list entry is read here; the test routine gets an empty string.
                    clsIc3.test_bulk("");
                    break;
                case "EXPORTLINEAL":
                    // A non-null list with at least one entry goes to ExportLineal whole.
                    if (m_ParameterList != null)
                    {
                        if (m_ParameterList.Count >0)
                        {
                            this.ExportLineal(m_ParameterList);
                        }
                    }
                    else
                    {
                        // The message is shown with an information icon. An empty but non-null
                        // list does nothing and shows no message.
                        MessageBox.Show("No ha seleccionado ningún documento", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }
                    break;
                case "LNFULL":
                    this.PerformLnFull();
                    break;
                case "DownloadLN":
                    this.perfomDescargarListasNegras();
                    break;
                case "P":
                    CLS_ImportarCFDISAT clsIc5 = new CLS_ImportarCFDISAT();
                    // Like TEST, this ignores the list and passes an empty string.
                    clsIc5.test_overwrite("");
                    break;
                case "ANEJ":
                    performForm(new AuditaNET.Forms.xANR110115());
                    break;
                case "TESTTILE":
                    // TESTTILE opens the same form type as ANCQ.
                    performForm(new xANC650010());
                    break;
                case "ANEK":
                    performSendEmail(m_ParameterList);
                    break;
                case "ANEL":
                    performListaNegraProveedores(m_ParameterList);
                    break;
                case "ANEM":
                    performForm(new xERP150010());
                    break;
                case "ANEN":
                    PerformLoadSupplierVendorMaster(m_ParameterList);
                    break;
                case "ANEO":
                    performForm(new xCHK100010());
                    break;
                case "ANEP":
                    performForm(new xANC670010());
                    break;
                case "ANEZ":
                    performForm(new xANC990010());
                    break;
                case "ANIA":
                    // The form is shown with ShowDialog rather than performForm. Settings are
                    // applied only when the list has more than two entries. For ["1", "7",
                    // "AUTOSTART"], IsAuto becomes true, Tipo becomes 1 and DiasAtras becomes 7.
                    xANC610010 ANIB = new xANC610010();
                    if (m_ParameterList != null && m_ParameterList.Count > 2)
                    {

                        if (m_ParameterList.FindAll(x => x.Contains("AUTOSTART")).Count > 0)
                        {
                            ANIB.IsAuto = true;
                        }

                        // Only "1" gives Tipo 1; any other text, including "2", gives 0.
                        ANIB.Tipo = (m_ParameterList[0]) == "1" ? 1 : 0;
                        // Convert.ToInt16 needs numeric text within the Int16 range, or it throws.
                        ANIB.DiasAtras = Convert.ToInt16((m_ParameterList[1]));
                    }
                    // ShowDialog is modal, so PerformOption returns only after the dialog closes.
                    // It runs with the form defaults when no settings were applied.
                    ANIB.ShowDialog();
                    break;
                case "ANIB":
                    performFindUUIDPagos(m_ParameterList);
                    break;
                case "ANEW":
                    performReportRecibosNominasSAT();
                    break;
                // ANFA and ANFA2 share this branch.
                case "ANFA":
                case "ANFA2":
                    VerifySelectProject(m_ParameterList);
                    performEnvioSolicitudWS(m_ParameterList);
                    break;
                case "ANFB":
                    performMonitorSATWS(m_ParameterList);
                    break;
                case "ANFC":
                    performMonitorSATMultiempresaWS(m_ParameterList);
                    break;
                case "ANFD":
                    // This guard checks base.ParameterList, not m_ParameterList. The break inside
                    // it leaves the switch after the warning, so the handler below is skipped.
                    if(base.ParameterList == null || base.ParameterList.Count <= 0)
                    {
                        MessageBox.Show("No se puede cargar el formulario, parametro requerido.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        break;
                    }
                    performNominasImportadas_Generico(m_ParameterList);
                    break;
                case "ANFE":
                    VerifySelectProject(m_ParameterList);
                    // Positions 0 and 1 only ever turn their flags on. Positions 2 to 5, when
                    // present, set theirs explicitly to true for "1" and false otherwise. For
                    // ["1", "0", "0", "1"], Multiempresa is true, SaveLog is untouched,
                    // SavePaymentsNotIssued is false, SaveResult is true and both Concilia flags
                    // keep their defaults.
                    xERP120011 ANFE = new xERP120011();
                    if (m_ParameterList != null)
                    {
                        if (m_ParameterList.Count > 0 && m_ParameterList[0] == "1")
                            ANFE.Multiempresa = true;
                        if (m_ParameterList.Count > 1 && m_ParameterList[1] == "1")
                            ANFE.SaveLog = true;

                        if (m_ParameterList.Count > 2)
                        {
                            if (m_ParameterList[2] == "1")
                            {
                                ANFE.SavePaymentsNotIssued = true;
                            }
                            else
                            {
                                ANFE.SavePaymentsNotIssued = false;
                            }

                        }
                        if (m_ParameterList.Count > 3)
                        {
                            if (m_ParameterList[3] == "1")
                            {
                                ANFE.SaveResult = true;
                            }
                            else
                            {
                                ANFE.SaveResult = false;
                            }
                        }

                        if (m_ParameterList.Count > 4)
                        {
                            if (m_ParameterList[4] == "1")
                            {
                                ANFE.ConciliaProveedores = true;
                            }
                            else
                            {
                                ANFE.ConciliaProveedores = false;
                            }
                        }

                        if (m_ParameterList.Count > 5)
                        {
                            if (m_ParameterList[5] == "1")
                            {
                                ANFE.ConciliaClientes = true;
                            }
                            else
                            {
                                ANFE.ConciliaClientes = false;
                            }
                        }

                        // The same substring test as in ANDC: an entry containing "AUTOSTART"
                        // anywhere marks the run as automatic.
                        if (m_ParameterList.Count > 0)
                        {
                            var parametro = m_ParameterList.FindAll(x => x.Contains("AUTOSTART"));

                            if (parametro.Count > 0)
                            {
                                ANFE.IsAutomatic = true;
                            }
                        }
                    }
                    performForm(ANFE);
                    break;
                case "ANFF":
                    VerifySelectProject(m_ParameterList);
                    PerformReporteComplementosPagos(m_ParameterList);
                    break;
                case "ANFS":
                    PerformCorreoSellosFiel(m_ParameterList);
                    break;
                case "CNML":
                    performForm(new xERP180010());
                    break;
                case "ANFG":
                    VerifySelectProject(m_ParameterList);
                    AuditaNET.Forms.SATProcess.xANC700010 ANFI = new AuditaNET.Forms.SATProcess.xANC700010();
                    if (m_ParameterList != null && m_ParameterList.Count > 0)
                    {
                        // Only "1" gives one month back; any other text gives 0.
                        ANFI.NumMesAtras = (m_ParameterList[0]) == "1" ? 1 : 0;

                    }
                    performForm(ANFI);
                    break;
                case "ANFH":
                    VerifySelectProject(m_ParameterList);
                    AuditaNET.Forms.xANR190010 ANFJ = new AuditaNET.Forms.xANR190010();

                    if (m_ParameterList != null && m_ParameterList.Count > 0)
                    {
                        // "F" selects invoices and "C" selects payment complements. Matching is
                        // exact and case-sensitive, so "f" or any other value leaves TypeData at
                        // its default.
                        if (m_ParameterList[0].ToString() == "F") ANFJ.TypeData = AuditaNET.Forms.xANR190010.TypeCFDI.Facturas;
                        else if (m_ParameterList[0].ToString() == "C") ANFJ.TypeData = AuditaNET.Forms.xANR190010.TypeCFDI.ComplementosDePago;

                        if (m_ParameterList.Count > 1)
                        {
                            // Only the exact text "M" in the second position turns on
                            // Multiempresa.
                            if (m_ParameterList[1].ToString() == "M")
                            {
                                ANFJ.Multiempresa = true;
                            }
                        }
                    }


                    performForm(ANFJ);
                    break;
                case "ANFI":
                    VerifySelectProject(m_ParameterList);
                    performForm(new xERP170010());
                    break;
                case "ANFJ":
                    VerifySelectProject(m_ParameterList);
                    performForm(new xANU230010());
                    break;
                    // ANFI, ANFJ and ANFK each run the project check and then open a new form,
                    // with no parameters applied.
                    case "ANFK":
                    VerifySelectProject(m_ParameterList);
                    performForm(new xERP220010());
                    break;
                case "EXPORTPAGOSERP":
                    VerifySelectProject(m_ParameterList);
                    ReporteGlobalERP(m_ParameterList);
                    break;
                case "ANRE":
                    Forms.Dalnolio.xANC730010 ANRE = new Forms.Dalnolio.xANC730010();
                    if (m_ParameterList != null)
                    {
                        // The origin is set only when the list has exactly one entry. With two or
                        // more, even if index 0 is "P", OrigenSAT keeps its default.
                        if (m_ParameterList.Count == 1)
                        {
                            if (m_ParameterList[0] == "P")
                                ANRE.OrigenSAT = "PROVEEDORES";
                            if (m_ParameterList[0] == "C")
                                ANRE.OrigenSAT = "CLIENTES";
                        }
                    }
                    performForm(ANRE);
                    break;
                case "EXCLUSIONPAGOS":
                    ExclusionPagosREP();
                    break;
                case "CHKAUTO":
                    ChkAuto();
                    break;
                case "IMPORT_TEST":
                    CLS_ImportarCFDISAT clsImp = new CLS_ImportarCFDISAT();
                    String BulkType = "";
                    if (m_ParameterList != null)
                    {
                        if (m_ParameterList.Count > 0)
                        {
                            // Index 0 is converted twice: 0 runs the bulk test and 1 runs the
                            // overwrite test. Any other number does nothing, and non-numeric text
                            // throws FormatException. BulkType is always the empty string here.
                            if (Convert.ToInt32(m_ParameterList[0]) == 0)
                            {
                                clsImp.test_bulk(BulkType);
                            }
                            if (Convert.ToInt32(m_ParameterList[0]) == 1)
                            {
                                clsImp.test_overwrite(BulkType);
                            }
                        }
                    }

                    break;
                case "COMP_IMP_MISATIX":
                    performComprobantesImportados_misatix(m_ParameterList);
                    break;
                case "ANE99":
                    VerifySelectProject(m_ParameterList);
                    performMetadatosvsDescargadosMultiempresa(m_ParameterList);
                    break;
                case "ANRF":
                    performForm(new xANC460010());
                    break;
                case "ANRE1":
                    performForm(new AuditaNET.Forms.xANC690010());
                    break;
                case "ANRE2":
                    VerifySelectProject(m_ParameterList);
                    AuditaNET.Forms.xANC700010 ANRE2 = new AuditaNET.Forms.xANC700010();
                    // Each line repeats the null and count checks on its own. Automatic mode comes
                    // from "1" at position 1 rather than from an AUTOSTART entry.
                    if (m_ParameterList != null && m_ParameterList.Count > 0 && m_ParameterList[0] == "1")
                        ANRE2.Multiempresa = true;
                    if (m_ParameterList != null && m_ParameterList.Count > 1 && m_ParameterList[1] == "1")
                        ANRE2.IsAutomatic = true;
                    performForm(ANRE2);
                    break;
                case "ANRD":
                    xERP210010 ANRD = new xERP210010();
                    if (m_ParameterList != null)
                    {
                        if (m_ParameterList.Count > 0 && m_ParameterList[0] == "1")
                            ANRD.Multiempresa = true;
                    }
                    // This form is not passed to performForm; only its loadimport method is
                    // called, after Multiempresa is set.
                    ANRD.loadimport();
                    break;
                case "ANRG":
                    VerifySelectProject(m_ParameterList);
                    performAnalysisMetadataWS(m_ParameterList);
                    break;
                case "CEEP":
                    performForm(new AuditaNET.Forms.Dalnolio.xANC740010());
                    break;
                case "REEP":
                    performEstatusProyectos(m_ParameterList);
                    break;
                case "ANBQWS":
                    xANC770010 ANBQWS = new xANC770010();
                    if (m_ParameterList != null)
                    {
                        // The guard requires more than two entries. Index 3 is read only when
                        // present; with exactly three entries the month division keeps its
                        // default.
                        if (m_ParameterList.Count > 2)
                        {
                            if (m_ParameterList.FindAll(x => x.Contains("AUTOSTART")).Count > 0)
                                ANBQWS.IsAuto = true;
                            // Emitidos and Recibidos become 1 only when their entry is "1". For
                            // ["1", "0", "3", "2"], Emitidos is 1, Recibidos keeps its default,
                            // MesesAtras is 3 and DivisionMes is 2.
                            if (m_ParameterList[0] == "1")
                                ANBQWS.Emitidos = 1;
                            if (m_ParameterList[1] == "1")
                                ANBQWS.Recibidos = 1;

                            ANBQWS.MesesAtras = Convert.ToInt16(m_ParameterList[2].ToString());
                            if (m_ParameterList.Count > 3)
                                ANBQWS.DivisionMes = Convert.ToInt16(m_ParameterList[3].ToString());
                        }
                    }
                    // Shown modally, with or without settings, just like the ANIA dialog.
                    ANBQWS.ShowDialog();
                    break;
                case "CXLS":
                    performForm(new AuditaNET.Forms.Utilerias.xANP100010());
                    break;
                case "TEST2":
                    // The importer is built with an empty connection string, and index 0 is read
                    // with no null or count check.
                    LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.CLS_ImportarCFDISATv2 LORVAVEX112 = new CLS_ImportarCFDISATv2("");

                    CLS_SolicitudInfo Selected_Solicitud = new CLS_SolicitudInfo();
                    // The request asks the import not to overwrite and to keep files, and it is
                    // passed to StartImport with the text at index 0.
                    Selected_Solicitud.Overwrite = false;
                    Selected_Solicitud.KeepFiles = true;
                    LORVAVEX112.StartImport(Selected_Solicitud, m_ParameterList[0].ToString() ??"");
                    // The message appears only after StartImport returns without throwing.
                    MessageBox.Show("Importación Completa");

                    break;
                case "ANRH":
                    ImportarArchivosCSV();
                    break;
                case "ANRI":
                    VerifySelectProject(m_ParameterList);
                    // ANRI and ANRJ run the project check and then hand the whole list to their
                    // handlers.
                    PerformImportXMLManual(m_ParameterList);
                    break;
                case "ANRJ":
                    VerifySelectProject(m_ParameterList);
                    PerformSATProcessCurrentDay(m_ParameterList);
                    break;
                case "ANRL":
                    performForm(new AuditaNET.Forms.xANR110016());
                    break;
                case "VERPDF":
                    if (m_ParameterList != null && m_ParameterList.Count > 0)
                    {
                        PerformVerPDF(m_ParameterList[0].ToString());
                    }
                    break;
                case "ANRM":
                    PerformVisorFacturasIngreso();
                    break;
                case "ANIMPORTUSOCFDI":
                    // The catalog import runs directly from a new business-layer object and reads
                    // no parameters.
                    LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CatalogosCFDI.CLS_CFDIUsoCfdiBAL env = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CatalogosCFDI.CLS_CFDIUsoCfdiBAL();
                    env.ImportFromExcel();
                    break;
                case "ANRN":
                    ComprobantesImportadosBusquedaAvanzada(m_ParameterList);
                    break;
                case "ANRO":
                    var executeLogic = new LORVAVEX.MINETRA.Satelites.AuditaNET.WinForms.Classes.CLS_Execute();
                    // Index 0 is passed with no null or count check.
                    executeLogic.PerformExportToExcelSubset(m_ParameterList[0]);
                    break;
                case "ANRP":
                    performForm(new AuditaNET.Forms.xANC110014());
                    break;
                case "ANRQ":
                    VerifySp();
                    break;
                case "ANRR":
                    PerformValidateOfConciliation();
                    break;
                case "ANRS":
                    if (m_ParameterList != null && m_ParameterList.Count > 0)
                    {
                        // The object initializer sets MesAtras from index 0 before performForm
                        // receives the form. Non-numeric text throws FormatException, and an empty
                        // or null list opens nothing.
                        performForm(new xANC510020() { MesAtras = Convert.ToInt32(m_ParameterList[0].ToString())});
                    }
                    break;
                // Unknown keys end here without a message or exception.
                default:
                    break;
            }
        }
    }
}
