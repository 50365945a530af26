/*
 * Partial form code that records Article 69 and 69B RFC verification runs, builds the
 * acknowledgement report data, and drives loading, export, logging, e-mail and date parsing for
 * the form. LoadFormOnThread runs in the background and reaches the screen only through CallBack
 * events keyed by StepCustom strings, plus one Invoke for the toolbar buttons. State is shared
 * through form fields such as CurrentArticle, dtRFCsInternos, dtFACTURAS, dsVALIDATIONS and
 * dtEstatus, and CurrentArticle picks between the "69" and "69B" branches throughout.
 * GetReportSource copies the marked grid rows into report tables, and SetNullToDefaultValues then
 * fills their blanks.
 */
#region Using Directives

using System;
using System.IO;
using System.Data;

using LORVAVEX.EVRERA;
using static LORVAVEX.EVRERA.GLOBAL;

using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Grid;
using DevExpress.XtraGrid.Views.Base;
using DevExpress.XtraPrinting.Export;

using DevExpress.XtraPrinting;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Articulo69;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
#endregion

namespace AuditaNET.Forms.Articulo69
{
	/// <summary>
	/// Formulario que verifica RFCs contra las listas
	/// del Articulo 69 y 69B
	/// </summary>
    public partial class xANP200111 : DevExpress.XtraEditors.XtraForm
    {
        /// <summary>
        /// Builds one history record for a finished verification and saves it. It computes client
        /// and supplier counts and invoice amounts for the RFCs that were checked. RFCs is placed
        /// unchanged inside DataTable filter expressions as the body of an IN list, so it must
        /// already be a comma-separated list of quoted literals, for example 'X1','X2'. Any
        /// exception is shown in a message box, and in that case nothing is saved.
        /// </summary>
        private void GuardarBitacoraVerificacion(int TotalVericacion, int CantidadEncontrados,
            string RFCs, string mensaje, string Acccion)
        {
            try
            {
                CLS_HistorialVerificacionArticulo69Info clsVerificacion = new CLS_HistorialVerificacionArticulo69Info();

                // Formatting the time to whole seconds and parsing it back drops the milliseconds,
                // so the stored verification time has second precision.
                string date = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss"); // Now give you current date and time of the system
                clsVerificacion.FechaVerificacion = Convert.ToDateTime(date);

                clsVerificacion.CantidadEncontrados = CantidadEncontrados;
                clsVerificacion.TotalVericacion = TotalVericacion;
                clsVerificacion.Message = mensaje;
                clsVerificacion.Accion = Acccion;

                // An empty list would produce "RFC in ()", which is not a valid filter. Two single
                // quotes give the IN list one empty-string item, so every count below becomes 0
                // and every sum becomes DBNull.
                if(string.IsNullOrEmpty(RFCs))
                {
                    RFCs = "''";
                }

                // The article code saved with the record is "69" for Articulo69 and "69B" for
                // every other ArticleType.
                if(CurrentArticle == ArticleType.Articulo69)
                {
                    clsVerificacion.Articulo = "69";
                }
                else
                {
                    clsVerificacion.Articulo = "69B";
                }

                // Counts the internal RFC rows from the Proveedores origin whose RFC appears in
                // the checked list. The null and DBNull test that follows maps an empty result to
                // 0.
                object sumObjectComputeCountRFCProveedores = dtRFCsInternos.Compute("count(RFC)",
                    string.Format("Origen = 'Proveedores' and RFC in ({0})", RFCs));
                if (sumObjectComputeCountRFCProveedores != null && sumObjectComputeCountRFCProveedores != System.DBNull.Value)
                {
                    clsVerificacion.CantidadRFCProveedores = Convert.ToInt32(sumObjectComputeCountRFCProveedores);
                }
                else
                {
                    clsVerificacion.CantidadRFCProveedores = 0;
                }

                object sumObjectComputeCountRFCClientes = dtRFCsInternos.Compute("count(RFC)",
                    string.Format("Origen = 'Clientes' and RFC in ({0})", RFCs));
                if (sumObjectComputeCountRFCClientes != null && sumObjectComputeCountRFCClientes != System.DBNull.Value)
                {
                    clsVerificacion.CantidadRFCClientes = Convert.ToInt32(sumObjectComputeCountRFCClientes);
                }
                else
                {
                    clsVerificacion.CantidadRFCClientes = 0;
                }

                // count(UUIDSAT) counts only rows with a non-null UUIDSAT. The result is the
                // number of supplier invoices for the listed RFCs.
                object sumObjectComputeCountProveedoresTotal = dtFACTURAS.Compute("count(UUIDSAT)",
                    string.Format("Origen = 'Proveedores' and RFC in ({0})", RFCs));
                if (sumObjectComputeCountProveedoresTotal != null && sumObjectComputeCountProveedoresTotal != System.DBNull.Value)
                {
                    clsVerificacion.TotalComprobantesProveedores = Convert.ToInt32(sumObjectComputeCountProveedoresTotal);
                }
                else { clsVerificacion.TotalComprobantesProveedores = 0; }

                // DataTable.Compute returns DBNull for sum() when no row matches the filter, which
                // is why the else branch stores 0 and not a conversion result.
                object sumObjectTotalSATProveedoresTotal = dtFACTURAS.Compute("sum(TotalSAT)",
                    string.Format("Origen = 'Proveedores' and RFC in ({0})", RFCs));
                if (sumObjectTotalSATProveedoresTotal != null && sumObjectTotalSATProveedoresTotal != System.DBNull.Value)
                {
                    clsVerificacion.MontoTotalProveedores = Convert.ToDouble(sumObjectTotalSATProveedoresTotal);
                }
                else { clsVerificacion.MontoTotalProveedores = 0; }

                object sumObjectComputeCountClientesTotal = dtFACTURAS.Compute("count(UUIDSAT)",
                    string.Format("Origen = 'Clientes' and RFC in ({0})", RFCs));
                if (sumObjectComputeCountClientesTotal != null && sumObjectComputeCountClientesTotal != System.DBNull.Value)
                {
                    clsVerificacion.TotalComprobantesClientes = Convert.ToInt32(sumObjectComputeCountClientesTotal);
                }
                else { clsVerificacion.TotalComprobantesClientes = 0; }

                
                object sumObjectTotalSATClientesTotal = dtFACTURAS.Compute("sum(TotalSAT)",
                    string.Format("Origen = 'Clientes' and RFC in ({0})", RFCs));
                if (sumObjectTotalSATClientesTotal != null && sumObjectTotalSATClientesTotal != System.DBNull.Value)
                {
                    clsVerificacion.MontoTotalClientes = Convert.ToDouble(sumObjectTotalSATClientesTotal);
                }
                else
                {
                    clsVerificacion.MontoTotalClientes = 0;
                }

                // Leaving out the Origen condition totals invoices from every origin. The value
                // equals the supplier and client counts added together only when those two are the
                // only origins in dtFACTURAS.
                object sumObjectCountFacturasTotal = dtFACTURAS.Compute("count(UUIDSAT)",
                    string.Format("RFC in ({0})", RFCs));
                if (sumObjectCountFacturasTotal != null && sumObjectCountFacturasTotal != System.DBNull.Value)
                {
                    clsVerificacion.TotalComprobantes = Convert.ToInt32(sumObjectCountFacturasTotal);
                }
                else
                {
                    clsVerificacion.TotalComprobantes = 0;
                }

                object sumObjectTotalSATFacturasTotal = dtFACTURAS.Compute("sum(TotalSAT)",
                    string.Format("RFC in ({0})", RFCs));
                if (sumObjectTotalSATFacturasTotal != null && sumObjectTotalSATFacturasTotal != System.DBNull.Value)
                {
                    clsVerificacion.MontoTotalFacturas = Convert.ToDouble(sumObjectTotalSATFacturasTotal);
                }
                else
                {
                    clsVerificacion.MontoTotalFacturas = 0;
                }
                
                // The record is saved only after every field above is filled. An exception at any
                // earlier step skips the save.
                CLS_HistorialVerificacionArticulo69BAL historialVerificacion = new CLS_HistorialVerificacionArticulo69BAL();
                historialVerificacion.Save(clsVerificacion);
            }
            catch (Exception ex)
            {
                System.Windows.Forms.MessageBox.Show("GuardarBitacoraVerificacion: " + ex.Message);
            }
        }
        
        /// <summary>
        /// Reads the most recent history entry for the current article and sends its verification
        /// time to the UI as a CONTROLDATEVERIFICATION step. If there is no prior entry, no event
        /// is sent and the date shown on screen stays unchanged.
        /// </summary>
        private void getDateVerification()
        {
            CLS_HistorialVerificacionArticulo69Info clsVerificacion = new CLS_HistorialVerificacionArticulo69Info();
            CLS_HistorialVerificacionArticulo69BAL historialVerificacion = new CLS_HistorialVerificacionArticulo69BAL();

            string Article = string.Empty;
            if (CurrentArticle == ArticleType.Articulo69)
            {
                Article = "69";
            }
            else
            {
                Article = "69B";
            }

            clsVerificacion = historialVerificacion.GetLasHistorial(Article);

            if (clsVerificacion != null)
            {
                CallBack.FireEvent(new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo
                {
                    StepCustom = "CONTROLDATEVERIFICATION",
                    StrValue = clsVerificacion.FechaVerificacion.ToString()
                });
            }  
        }
        
        /// <summary>
        /// Runs off the UI thread, so every screen change is requested through CallBack events
        /// rather than made directly. The bar item visibility settings near the end are applied
        /// on the UI thread through Invoke.
        /// </summary>
        private void LoadFormOnThread(bool _ValidarDatatable, AutoStart _AutoVerify, DataTable _dtRFCsInternos, DataSet _dsVALIDATIONS,
            DataTable _dtBOLETINADOS, DataTable _dtFACTURAS, DataTable _dtEstatus)
        {
            try
            {
                // SHOWLOADING is sent first. The finally block always sends the matching
                // HIDELOADING, even when a step below throws.
                CallBack.FireEvent(new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo()
                {
                    StepCustom = "SHOWLOADING"
                });

                // Without auto-verify, the tables the caller passed in are handed to
                // InitDataCallBack. With auto-verify, the parameters are replaced by new empty
                // structures and published through events so the form has empty grids before the
                // query starts.
                if (_AutoVerify == AutoStart.No)
                {
                    InitDataCallBack(_ValidarDatatable, _dtRFCsInternos, _dsVALIDATIONS, _dtBOLETINADOS, _dtFACTURAS);
                }
                else
                {
                    LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69.CLS_Articulo69BAL clsArticulo69 =
                        new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69.CLS_Articulo69BAL();
                    LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69.CLS_Articulo69B_BAL clsArticulo69B =
                        new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69.CLS_Articulo69B_BAL();

                    _dsVALIDATIONS = new System.Data.DataSet("ARTICULO69");
                    // The result table layout depends on the article. The invoice table layout
                    // comes from the 69B business class for both articles.
                    _dtBOLETINADOS = CurrentArticle == ArticleType.Articulo69 ? clsArticulo69.CreateDefaultResultTableStructureArticulo69() :
                        clsArticulo69B.CreateDefaultResultTableStructureArticulo69B();
                    _dtFACTURAS = clsArticulo69B.CreateDefaulFacturas();

                    CallBack.FireEvent(new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo()
                    {
                        StepCustom = "LOCALTOGLOBAL1",
                        Obj = _dsVALIDATIONS
                    });
                    // LOCALTOGLOBAL2 carries the result table in Obj and the invoice table in
                    // TableValue. LOADONGRID is sent after both LOCALTOGLOBAL steps so the grid
                    // binds to tables that are already published.
                    CallBack.FireEvent(new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo()
                    {
                        StepCustom = "LOCALTOGLOBAL2",
                        Obj = _dtBOLETINADOS,
                        TableValue = _dtFACTURAS,
                        BoolValue = false
                    });
                    CallBack.FireEvent(new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo()
                    {
                        StepCustom = "LOADONGRID"
                    });
                }

                // These steps run in both branches, after the data tables are set up.
                getDateVerification();

                CargarCamposArticulo69AND69B();
                CargarComboFiltros();

                CallBack.FireEvent(new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo()
                {
                    StepCustom = "GENERAL"
                });

                LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69.CLS_EstatusInvestigacionBAL clsEstatus =
                    new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69.CLS_EstatusInvestigacionBAL();

                // The status list is stored in the form field and also sent through INICIARESTATUS
                // before the per-status buttons below are requested.
                dtEstatus = clsEstatus.ListaEstatusInvestigacion();
                _dtEstatus = dtEstatus;

                CallBack.FireEvent(new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo()
                {
                    StepCustom = "INICIARESTATUS",
                    Obj = _dtEstatus
                });
                

                // One BUTTONTEMP event is sent per status row, carrying the status name and its
                // num_doc value as an integer. A null num_doc would make Convert.ToInt32 return 0,
                // while a non-numeric value throws and goes to the ERROR step.
                foreach (DataRow vRow in _dtEstatus.Rows)
                {
                    CallBack.FireEvent(new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo()
                    {
                        StepCustom = "BUTTONTEMP",
                        Obj = bar1.Manager,
                        StrValue = vRow["Estatus"].ToString(),
                        IntValue = Convert.ToInt32(vRow["num_doc"])
                    });
                }

                CallBack.FireEvent(new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo()
                {
                    StepCustom = "SETCOMBOORIGEN"
                });

                // The XML and PDF buttons are shown only when VerRelacion is Yes. The
                // related-invoices button follows the opposite rule, so exactly one of the two
                // groups is visible.
                this.Invoke((System.Windows.Forms.MethodInvoker)delegate
                {
                    barLargeButtonItemVerXML.Visibility = VerRelacion != VerRelacionType.Yes ? DevExpress.XtraBars.BarItemVisibility.Never : DevExpress.XtraBars.BarItemVisibility.Always;
                    barLargeButtonItemDescargarXML.Visibility = VerRelacion != VerRelacionType.Yes ? DevExpress.XtraBars.BarItemVisibility.Never : DevExpress.XtraBars.BarItemVisibility.Always;
                    barLargeButtonItemVerPDF.Visibility = VerRelacion != VerRelacionType.Yes ? DevExpress.XtraBars.BarItemVisibility.Never : DevExpress.XtraBars.BarItemVisibility.Always;
                    barLargeButtonItemDescargarPDF.Visibility = VerRelacion != VerRelacionType.Yes ? DevExpress.XtraBars.BarItemVisibility.Never : DevExpress.XtraBars.BarItemVisibility.Always;
                    FacturasRelacionadasbarLargeButtonItem.Visibility = VerRelacion != VerRelacionType.Yes ? DevExpress.XtraBars.BarItemVisibility.Always : DevExpress.XtraBars.BarItemVisibility.Never;
                });

            }
            catch (Exception ex)
            {
                // Errors are reported as an ERROR step with the exception message, not thrown,
                // because this method runs off the UI thread.
                CallBack.FireEvent(new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo
                {
                    StepCustom = "ERROR",
                    StrValue = ex.Message
                });
            }
            finally
            {
                CallBack.FireEvent(new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo()
                {
                    StepCustom = "HIDELOADING"
                });

                // BTNCONSULTAR is sent after the loading indicator is hidden. It is sent whenever
                // auto-verify is on, including after an error in the try block.
                if (_AutoVerify == AutoStart.Yes)
                {
                    CallBack.FireEvent(new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo()
                    {
                        StepCustom = "BTNCONSULTAR"
                    });
                }
            }
        }

        
        /// <summary>
        /// Builds the data set for the verification acknowledgement report. It has two tables:
        /// TipoArticulo, with one row holding the article and today's short date, and
        /// ValidatedRFCs, with one row per grid row whose Marcar is true. The columns are added
        /// without a type, so they are all strings, which decides how SetNullToDefaultValues fills
        /// the blanks.
        /// </summary>
        private System.Data.DataSet GetReportSource()
        {
            try
            {
                System.Data.DataSet ds = new System.Data.DataSet("AcuseArt6969B");

                // The cast assumes gridControl2 is bound directly to a DataTable. Any other data
                // source fails here and the exception is rethrown to the caller.
                System.Data.DataTable dtVALIDATIONS = (System.Data.DataTable)gridControl2.DataSource;
                System.Data.DataTable dtTipoArticulo = new System.Data.DataTable("TipoArticulo");
                System.Data.DataTable dtValidado = new System.Data.DataTable("ValidatedRFCs");

                #region Columns

                dtValidado.Columns.Add("ID");
                dtValidado.Columns.Add("RFC");
                dtValidado.Columns.Add("RazonSocial");
                dtValidado.Columns.Add("FechaVerificacion");
                dtValidado.Columns.Add("Tipo");
                dtValidado.Columns.Add("IsArticulo69");
                dtValidado.Columns.Add("EstatusInvestigacion");
                dtValidado.Columns.Add("Origen");
                dtValidado.Columns.Add("Marcar");
                dtValidado.Columns.Add("FechaListaSAT");
                dtValidado.Columns.Add("FechaActualizacionLista");
                dtValidado.Columns.Add("Message");
                dtValidado.Columns.Add("Persona");
                dtValidado.Columns.Add("FechaInicial");
                dtValidado.Columns.Add("FechaPublicacion");
                dtValidado.Columns.Add("InfoSATpresunto");
                dtValidado.Columns.Add("InfoDOFpresunto");
                dtValidado.Columns.Add("InfoDesvirtuaron");
                dtValidado.Columns.Add("InfoDefinitivo");
                dtValidado.Columns.Add("FechaSATpresunto");
                dtValidado.Columns.Add("FechaDOFpresunto");
                dtValidado.Columns.Add("FechaSATdesvirtuaron");
                dtValidado.Columns.Add("FechaDOFdesvirtuaron");
                dtValidado.Columns.Add("FechaSATdefinitivo");
                dtValidado.Columns.Add("FechaDOFdefinitivo");
                dtValidado.Columns.Add("ResultadoFinal");

                #endregion

                #region dtTipoArticulo

                dtTipoArticulo.Columns.Add("FechaProcesoVerificacion");
                dtTipoArticulo.Columns.Add("Articulo");

                System.Data.DataRow drTipoArticulo = dtTipoArticulo.NewRow();
                if (CurrentArticle == ArticleType.Articulo69)
                {
                    drTipoArticulo["Articulo"] = "69";
                }
                else
                {
                    drTipoArticulo["Articulo"] = "69B";
                }

                drTipoArticulo["FechaProcesoVerificacion"] = DateTime.Now.ToShortDateString();
                dtTipoArticulo.Rows.Add(drTipoArticulo);

                ds.Tables.Add(dtTipoArticulo);

                #endregion
                #region dtValidado
                // Only rows marked in the grid go into the report. If none are marked,
                // ValidatedRFCs is still added, but it is empty.
                System.Data.DataRow[] drValidados = dtVALIDATIONS.Select(
                    string.Format("{0}", "Marcar = True"));

                if (drValidados != null && drValidados.Length > 0)
                {
                    if (CurrentArticle == ArticleType.Articulo69)
                    {
                        // The Articulo 69 branch copies the Persona and publication-date columns.
                        // The 69B branch copies the SAT and DOF information and date columns.
                        // Columns a branch does not fill stay null until SetNullToDefaultValues
                        // fills them.
                        foreach (System.Data.DataRow row in drValidados)
                        {
                            System.Data.DataRow drV = dtValidado.NewRow();
                            drV["ID"] = row["ID"];
                            drV["FechaVerificacion"] = DateTime.Now.ToShortDateString();
                            drV["RFC"] = row["RFC"];
                            drV["RazonSocial"] = row["RazonSocial"];
                            // A blank Tipo is replaced by mensajeResultOK, so rows with no list
                            // type still show the OK message in the report.
                            drV["Tipo"] = string.IsNullOrWhiteSpace(row["Tipo"].ToString().Trim()) ? mensajeResultOK : row["Tipo"];
                            drV["IsArticulo69"] = row["IsArticulo69"];
                            drV["EstatusInvestigacion"] = row["EstatusInvestigacion"];
                            drV["Message"] = row["Message"];
                            drV["Persona"] = row["Persona"];
                            drV["FechaInicial"] = row["FechaInicial"];
                            drV["FechaPublicacion"] = row["FechaPublicacion"];

                            drV["Origen"] = row["Origen"];
                            drV["Marcar"] = row["Marcar"];
                            // A blank ID marks an RFC that was not found on the list. Such a row
                            // gets mensajeResultOK as its final result and today's date as its
                            // list update date, while a row with an ID gets the "found" text and
                            // keeps its own update date.
                            drV["ResultadoFinal"] = string.IsNullOrWhiteSpace(row["ID"].ToString().Trim()) ? mensajeResultOK : "RFC encontrado en Articulo 69";
                            drV["FechaListaSAT"] = row["FechaListaSAT"];
                            drV["FechaActualizacionLista"] = string.IsNullOrWhiteSpace(row["ID"].ToString().Trim()) ? DateTime.Now.ToShortDateString() : row["FechaActualizacionLista"];

                            dtValidado.Rows.Add(drV);
                        }
                    }
                    else
                    {
                        foreach (System.Data.DataRow row in drValidados)
                        {
                            System.Data.DataRow drV = dtValidado.NewRow();
                            drV["ID"] = row["ID"];
                            drV["FechaVerificacion"] = DateTime.Now.ToShortDateString();
                            drV["RFC"] = row["RFC"];
                            drV["RazonSocial"] = row["RazonSocial"];
                            drV["Tipo"] = string.IsNullOrWhiteSpace(row["Tipo"].ToString().Trim()) ? mensajeResultOK : row["Tipo"];
                            drV["InfoSATpresunto"] = row["InfoSATpresunto"];
                            drV["InfoDOFpresunto"] = row["InfoDOFpresunto"];
                            drV["InfoDesvirtuaron"] = row["InfoDesvirtuaron"];
                            drV["InfoDefinitivo"] = row["InfoDefinitivo"];
                            drV["FechaSATpresunto"] = row["FechaSATpresunto"];
                            drV["FechaDOFpresunto"] = row["FechaDOFpresunto"];
                            drV["FechaSATdesvirtuaron"] = row["FechaSATdesvirtuaron"];
                            drV["FechaDOFdesvirtuaron"] = row["FechaDOFdesvirtuaron"];
                            drV["FechaSATdefinitivo"] = row["FechaSATdefinitivo"];
                            drV["FechaDOFdefinitivo"] = row["FechaDOFdefinitivo"];
                            drV["IsArticulo69"] = row["IsArticulo69"];
                            drV["EstatusInvestigacion"] = row["EstatusInvestigacion"];
                            drV["Origen"] = row["Origen"];
                            drV["Marcar"] = row["Marcar"];
                            drV["ResultadoFinal"] = string.IsNullOrWhiteSpace(row["ID"].ToString().Trim()) ? mensajeResultOK : "RFC encontrado en Articulo 69B";
                            drV["FechaListaSAT"] = row["FechaListaSAT"];
                            drV["FechaActualizacionLista"] = string.IsNullOrWhiteSpace(row["ID"].ToString().Trim()) ? DateTime.Now.ToShortDateString() : row["FechaActualizacionLista"];

                            dtValidado.Rows.Add(drV);
                        }
                    }

                    
                }
                #endregion

                ds.Tables.Add(dtValidado);

                // Runs after both tables are in the data set, so blanks in either table are filled
                // before the report binds to it.
                SetNullToDefaultValues(ds);

                return ds;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Looks up the acknowledgement report by its fixed key and returns the path to its report
        /// file, resolved against the current working directory and the report's Id. A missing
        /// report raises an exception with a Spanish message, and that exception is rethrown to the
        /// caller.
        /// </summary>
        private string LookForReportRPT()
        {
            try
            {
                string WorkingPath = Environment.CurrentDirectory;
                string strReportCode = string.Empty;

                CLS_ReportInfo report = null;
                CLS_gMaestraInfo gMaestraInfo = new LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo();
                CLS_ReportBAL repModel = new CLS_ReportBAL();

                report = repModel.GetReport("AuditaNet_AcuseVerificacionArt69_o_69B");
                if (report == null)
                {
                    string strMessage = "No se ha encontrado el reporte.";
                    throw new Exception(strMessage);
                }

                return repModel.GetRPTFilePath(WorkingPath, report.Id);                
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Replaces every DBNull or whitespace-only value in every table of the data set with a
        /// default that depends on the column type. Strings get ".", Int32 gets 0, DateTime gets 1
        /// January 2000, Decimal and Double get 0.0, and Boolean gets false. It returns 1 when it
        /// completes and 0 if any exception occurs, and values changed before the exception stay
        /// changed.
        /// </summary>
        private int SetNullToDefaultValues(DataSet dsXML)
        {
            try
            {
                if (dsXML != null && dsXML.Tables.Count > 0)
                {
                    foreach (DataTable vDataTable in dsXML.Tables)
                    {
                        if (vDataTable.Rows.Count > 0)
                        {
                            foreach (DataRow vDataRow in vDataTable.Rows)
                            {
                                foreach (DataColumn vDataColumn in vDataTable.Columns)
                                {
                                    // Calling ToString and Trim on the value lets a string of
                                    // spaces count as empty, the same as DBNull.
                                    if (vDataRow[vDataColumn.ColumnName] == DBNull.Value || vDataRow[vDataColumn.ColumnName].ToString().Trim() == string.Empty)
                                    {
                                        DateTime dtDefaultValue = new DateTime(2000, 1, 1);

                                        if (vDataColumn.DataType == System.Type.GetType("System.String"))
                                            vDataRow[vDataColumn.ColumnName] = ".";
                                        else if (vDataColumn.DataType == System.Type.GetType("System.Int32"))
                                            vDataRow[vDataColumn.ColumnName] = 0;
                                        else if (vDataColumn.DataType == System.Type.GetType("System.DateTime"))
                                            vDataRow[vDataColumn.ColumnName] = dtDefaultValue;
                                        else if (vDataColumn.DataType == System.Type.GetType("System.Decimal"))
                                            vDataRow[vDataColumn.ColumnName] = 0.0;
                                        else if (vDataColumn.DataType == System.Type.GetType("System.Double"))
                                            vDataRow[vDataColumn.ColumnName] = 0.0;
                                        else if (vDataColumn.DataType == System.Type.GetType("System.Boolean"))
                                            vDataRow[vDataColumn.ColumnName] = false;
                                        else
                                        {
                                            // For a column of any other type, the column is
                                            // switched to string before "." is assigned.
                                            vDataColumn.DataType = System.Type.GetType("System.String");
                                            vDataRow[vDataColumn.ColumnName] = ".";
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
                return 1;
            }
            catch (Exception)
            {
                return 0;
            }
        }

        private void barButtonItem6_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
        }
        /// <summary>
        /// Opens the XML viewer dialog for the RFC of the marked row in dtRFCsInternos. The dialog
        /// opens only when exactly one row is marked; no marked rows, or more than one, produces a
        /// message instead.
        /// </summary>
        private void barLargeButtonItem3_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                System.Data.DataRow[] row = dtRFCsInternos.Select(string.Format("{0}", "Marcar = True"));

                if (row.Length != 0)
                {
                    if (row.Length == 1)
                    {
                        foreach (System.Data.DataRow dataRow in row)
                        {
                            string Origen = row[0]["Origen"].ToString();
                            // The dialog is modal and is disposed by the using block when it
                            // closes.
                            using (var xml = new xANR180010 { RFC = row[0]["RFC"].ToString() })
                            {
                                xml.ShowDialog();
                            }
                        }
                    }
                    else
                    {
                        System.Windows.Forms.MessageBox.Show("Solo debe seleccionar un xml para poder visualizarlo.", "Ver XML", System.Windows.Forms.MessageBoxButtons.OK);
                    }
                }
                else
                {
                    System.Windows.Forms.MessageBox.Show("No se ha seleccionado para visualizar.", "Ver XML", System.Windows.Forms.MessageBoxButtons.OK);
                }
            }
            catch (Exception ex)
            {
                System.Windows.Forms.MessageBox.Show("barLargeButtonItemVerXML_ItemClick:" + ex.Message);
            }
        }
        /// <summary>
        /// Exports PDF only when the second tab page is selected; on any other tab it does nothing.
        /// When the grid has rows, the second argument of ExportarRegistrosPDF is false if some
        /// rows are marked and true if the user agrees to export all of them. When the grid is
        /// empty, the text box and LRFC_TMP decide whether the export runs.
        /// </summary>
        private void ExportPDFbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                if (xtraTabControl1.SelectedTabPage == xtraTabPage2)
                {
                    if (RFCSgridView.RowCount > 0)
                    {
                        // PostEditor commits a checkbox edit that is still open, so the current
                        // row's Marcar value reaches the table before AcceptChanges and the Select
                        // count below.
                        RFCSgridView.PostEditor();
                        this.dsVALIDATIONS.Tables["RFCExternos"].AcceptChanges();

                        if (this.dsVALIDATIONS.Tables["RFCExternos"].Select(string.Format("{0}", "Marcar = 'True'")).Length > 0)
                        {
                            this.ExportarRegistrosPDF("Individual", false);
                        }
                        else if (System.Windows.Forms.MessageBox.Show("No se ha seleccionado ningun registro a exportar, ¿Desea exportar todos los registros?",
                                "Exportar PDF", System.Windows.Forms.MessageBoxButtons.YesNo) == System.Windows.Forms.DialogResult.Yes)
                        {
                            this.dsVALIDATIONS.Tables["RFCExternos"].Select(string.Format("{0}", "Marcar = 'False'"));
                            this.ExportarRegistrosPDF("Individual", true);
                        }
                        else
                        {
                            System.Windows.Forms.MessageBox.Show("Exportacion cancelada", "Exportar PDF", System.Windows.Forms.MessageBoxButtons.OK);
                        }
                    }
                    else
                    {
                        // String.Split always returns at least one element, so the length test
                        // always passes. Whether the export runs therefore depends only on
                        // LRFC_TMP being non-empty.
                        string[] DelimitadorTextBox = textBoxListaEFC.Text.Split(new string[] { "\r\n" }, StringSplitOptions.None);

                        if ((DelimitadorTextBox.Length > 0) && (!string.IsNullOrEmpty(LRFC_TMP)))
                        {
                            this.ExportarRegistrosPDF("Individual", true);
                        }
                        else
                        {
                            System.Windows.Forms.MessageBox.Show("No existen registros a exportar", "Exportar PDF", System.Windows.Forms.MessageBoxButtons.OK);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                System.Windows.Forms.MessageBox.Show("ExportPDFbarButtonItem_ItemClick:" + ex.Message);
            }
        }

        #region RFCSgridView

        /// <summary>
        /// Inserts a page break at the current print position before each top-level group row.
        /// XtraGrid group row handles are negative starting at -1, so the handle &lt; -1 test skips
        /// the first group, and each later group starts on a new page.
        /// </summary>
        private void RFCSgridView_BeforePrintRow(object sender, DevExpress.XtraGrid.Views.Printing.CancelPrintRowEventArgs e)
        {
            GridView view = sender as GridView;
            if (view.IsGroupRow(e.RowHandle) && e.Level == 0 && e.RowHandle < -1)
            {
                foreach (DevExpress.XtraGrid.Views.Grid.ViewInfo.GridRowInfo row in (view.GetViewInfo() as DevExpress.XtraGrid.Views.Grid.ViewInfo.GridViewInfo).RowsInfo)
                {
                    if (row.RowHandle == e.RowHandle)
                    {
                        var Heigth = row.Bounds.Height;
                    }
                }
                e.PS.InsertPageBreak(e.Y);
            }
        }

        /// <summary>
        /// Sets up printing of the RFC grid: portrait Ledger paper with 5-unit margins on the left,
        /// right and bottom and a 50-unit top margin. Both the integer and the float margin
        /// properties are set to the same values.
        /// </summary>
        private void RFCSgridView_PrintInitialize(object sender, DevExpress.XtraGrid.Views.Base.PrintInitializeEventArgs e)
        {
            PrintingSystemBase ps = e.PrintingSystem as PrintingSystemBase;
            ps.PageSettings.Landscape = false;
            ps.PageSettings.BottomMargin = 5;
            ps.PageSettings.BottomMarginF = 5;

            ps.PageSettings.LeftMargin = 5;
            ps.PageSettings.LeftMarginF = 5;

            ps.PageSettings.RightMargin = 5;
            ps.PageSettings.RightMarginF = 5;

            ps.PageSettings.TopMargin = 50;
            ps.PageSettings.TopMarginF = 50;

            ps.PageSettings.PaperKind = System.Drawing.Printing.PaperKind.Ledger;
        }
        #endregion
        /// <summary>
        /// Appends a timestamped line to a daily text file in PathLog, named FileName followed by
        /// the current date. It writes nothing if either argument is null or empty, and any I/O
        /// error is swallowed so logging never stops the caller.
        /// </summary>
        public void SaveLog(string TypeMessage, string Description)
        {
            try
            {
                if (!string.IsNullOrEmpty(TypeMessage) && !string.IsNullOrEmpty(Description))
                {
                    // One file per day: every call on the same day appends to the same path.
                    string RutaFileLog = string.Format("{0}/{1}{2}.txt", PathLog, FileName, DateTime.Now.ToString("yyyy-MM-dd"));

                    if (!Directory.Exists(PathLog))
                    {
                        Directory.CreateDirectory(PathLog);
                    }

                    using (StreamWriter sw = File.AppendText(RutaFileLog))
                    {
                        // Line breaks in the description become spaces so that each entry stays on
                        // one line of the log file.
                        sw.Write(string.Format("{0} - [{1}] - {2}: {3}", DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"), TypeMessage, CONFIG.ProjectName, Description.Replace("\r\n", " ")));
                        sw.WriteLine();
                    }
                }
            }
            catch (Exception)
            {
            }
        }
        /// <summary>
        /// E-mails an error report to the configured administrators. The subject and first body
        /// line name the current article, and the body is Message followed by TextError on a new
        /// line. Any failure, including a configuration read failure, is shown in a message box and
        /// not thrown.
        /// </summary>
        public void SendMailError(string Message, string TextError)
        {
            try
            {
                CLS_EstuderConfigurationInfo cluderInfo = new CLS_EstuderConfigurationInfo();
                CLS_ClientConfiguration clsconfid = new CLS_ClientConfiguration();
                cluderInfo = clsconfid.GetConfig();

                LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69.CLS_Articulo69BAL clsArticulo69 =
                    new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69.CLS_Articulo69BAL();
                LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69.CLS_Articulo69B_BAL clsARticulo69B =
                    new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69.CLS_Articulo69B_BAL();

                 // Mail is sent only when the configured SMTP login is non-empty and differs from
                 // one fixed support login; otherwise the method returns without doing anything.
                 if (cluderInfo.SmtpLogin != "soporte@correo.example" && !string.IsNullOrEmpty(cluderInfo.SmtpLogin))
                 {
                    ProgramMessageBarStaticItem.Caption = "Enviando Correo...................";

                    LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration ClsConf = new LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration();
                    // The configuration is read a second time here. This second copy supplies the
                    // SMTP server, port, credentials and SSL flag, while the first copy decides
                    // the login check and the recipients.
                    LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo clunsederInfo = ClsConf.GetConfig();

                    string MessageMail = string.Format("{0}{1}{2}", Message, Environment.NewLine, TextError);
                    string Mensaje = CurrentArticle == ArticleType.Articulo69 ? "Reporte de Estados de RFCs bajo el Articulo 69" :
                        "Reporte de Estados de RFCs bajo el Articulo 69B";

                     System.Collections.Generic.List<string> lstMail = new System.Collections.Generic.List<string>();

                     // Recipients come from AdministratorEmail split on ';'. When that is empty,
                     // the SMTP login itself is the only recipient.
                     if (!string.IsNullOrEmpty(cluderInfo.AdministratorEmail.ToString()))
                     {
                         foreach (string mail in cluderInfo.AdministratorEmail.ToString().Split(';'))
                         {
                             lstMail.Add(mail);
                         }
                     }
                     else
                     {
                         lstMail.Add(cluderInfo.SmtpLogin.ToString());
                     }

                     LORVAVEX.EVRERA.BusinessLayer.CLS_Email.SendEmailMessage(clunsederInfo.SmtpServer, clunsederInfo.SmtpPort, clunsederInfo.SmtpLogin,
                     clunsederInfo.SmtpPass, clunsederInfo.SmtpLogin, Mensaje, lstMail, Mensaje, MessageMail, false, true, null, clunsederInfo.SmtpSSL);
                 }
            }
            catch (Exception ex)
            {
                System.Windows.Forms.MessageBox.Show(string.Format("SendMailError: {0}", ex.Message), " Envio Correo", System.Windows.Forms.MessageBoxButtons.OK);
            }
        }

        /// <summary>
        /// Parses a date string and returns it as day/month/year with two-digit day and month and a
        /// trailing space, for example day 5 and month 3 give "05/03/" plus the year. It first
        /// tries Mexican Spanish rules and then US English rules, and returns a fixed fallback
        /// string if both fail.
        /// </summary>
        public string ValidarFecha(string iDate)
        {
            System.Globalization.CultureInfo provider;
            DateTime vFecha;

            try
            {
                provider = new System.Globalization.CultureInfo("es-MX");
                // Spanish "a.m." and "p.m." markers are replaced with "AM" and "PM" before
                // parsing.
                iDate = iDate.Replace("a.m.", "AM");
                iDate = iDate.Replace("a. m.", "AM");
                iDate = iDate.Replace("p.m.", "PM");
                iDate = iDate.Replace("p. m.", "PM");

                // A parse failure here moves control to the catch block. The am/pm replacements
                // above are kept for the US retry.
                vFecha = DateTime.Parse(iDate, provider);
                return string.Format("{0}/{1}/{2} ",
                    vFecha.Day < 10 ? "0" + vFecha.Day.ToString() : vFecha.Day.ToString(),
                    vFecha.Month < 10 ? "0" + vFecha.Month.ToString() : vFecha.Month.ToString(),
                    vFecha.Year.ToString());
            }
            catch
            {
                provider = new System.Globalization.CultureInfo("en-US");
                try
                {
                    vFecha = DateTime.Parse(iDate, provider);
                    // The US branch puts month before day, because the format string uses argument
                    // {1} first, so its output order differs from the Spanish branch.
                    return string.Format("{1}/{0}/{2} ",
                        vFecha.Day < 10 ? "0" + vFecha.Day.ToString() : vFecha.Day.ToString(),
                        vFecha.Month < 10 ? "0" + vFecha.Month.ToString() : vFecha.Month.ToString(),
                        vFecha.Year.ToString());
                }
                catch
                {
                    return "01/01/1900";
                }
            }
        }

        /// <summary>
        /// Same parsing order as ValidarFecha, but it returns the DateTime itself. If both cultures
        /// fail, it returns the fixed fallback date parsed with US rules, not an exception.
        /// </summary>
        public DateTime ValidarFecha2(string iDate)
        {
            System.Globalization.CultureInfo provider = new System.Globalization.CultureInfo("es-MX");
            try
            {
                iDate = iDate.Replace("a.m.", "AM");
                iDate = iDate.Replace("a. m.", "AM");
                iDate = iDate.Replace("p.m.", "PM");
                iDate = iDate.Replace("p. m.", "PM");
                return DateTime.Parse(iDate, provider);
            }
            catch
            {
                // The retry uses the string that already has AM and PM in it, because the
                // replacements above changed iDate before the Spanish parse failed.
                provider = new System.Globalization.CultureInfo("en-US");
                try
                {
                    return DateTime.Parse(iDate, provider);
                }
                catch
                {
                    return DateTime.Parse("01/01/1900", provider);
                }
            }
        }
    }
}
