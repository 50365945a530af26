/*
 * Registers the SATProcess module with the host's assembly framework. It reports its name and
 * description from resources, lists the book structures its tables need, and installs them in one
 * transaction. ExecuteAssemblyBookStructure opens three connections and publishes them on the
 * static SqlHelper.CHKConnections. It then runs the base book installation and creates a report,
 * the default bitacora subset, stored procedures and column changes before committing. The
 * connection-string and ProjectID properties must be set first, because the book list, the stored
 * procedures and the menu arguments read them.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Threading;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.EVRERA.Clases;
using LORVAVEX.EVRERA.Data;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.EVRERA.EntityObjects;
using SATProcessCore.BusinessLayer.Historics;
using SATProcessCore.BusinessLayer.SATProcess;
using SATProcessCore.BusinessLayer.SATWSProcess;
using System.Drawing;
using System.Drawing.Imaging;
using SATProcessCore.BusinessLayer.DownloadCenter.DocumentsTypes;

namespace SATProcessCore.BusinessLayer
{
    public class CHKAuditaNET : CLS_AssemblyStructure
    {
        #region Const's
        /// <summary>
        /// Passed to every GetBookStructure call, so each book in GetDefaultBookStruct is
        /// registered under "SATProcess".
        /// </summary>
        string m_AssemblyName = "SATProcess";
        /// <summary>
        /// Program code given to the menu root, its items and its options in verifyAuditaNETMenu.
        /// </summary>
        string m_AssemblyNameAuditaNet = "AuditaNET";
        /// <summary>
        /// Executable that the EXE-type menu options launch.
        /// </summary>
        const string m_DefaultAuditaNETExe = "SATProcess.exe";
        #endregion

        #region Properties
        /// <summary>
        /// Read by GetDefaultBookStruct for two of its books and by ExecuteAssemblyBookStructure,
        /// so set it before calling either.
        /// </summary>
        public String EBookConnectionString { get; set; }
        public String PasswordConnectionString { get; set; }
        public String EstuderConnectionString { get; set; }

        /// <summary>
        /// Given to the bulk-metadata stored procedure builders and appended as the last argument
        /// of the EXE menu options.
        /// </summary>
        public Int32 ProjectID { get; set; }
        #endregion


        public override string GetAssemblyDescription()
        {
            return Properties.Resources.ProgramDescription;
        }

        public override Image GetAssemblyIcon()
        {
            // No icon is supplied, so callers receive null.
            return null;
        }

        public override string GetAssemblyName()
        {
            return Properties.Resources.AssemblyName;
        }

        public override string GetAssemblyUrl()
        {
            return string.Empty;
        }

        public override List<CLS_BookStructure> GetDefaultBookStruct()
        {
            // Twenty book structures, all under m_AssemblyName. Most BAL objects get an empty
            // string, but BitacoraOpinionCumplimientoBAL and BitacoraSituacionFiscalBAL receive
            // EBookConnectionString.
            return new List<CLS_BookStructure>()
            {
                new CLS_Solicitud_BAL("").GetBookStructure(m_AssemblyName),
                new CLS_Verificacion_BAL("").GetBookStructure(m_AssemblyName),
                new CLS_Descarga_BAL("").GetBookStructure(m_AssemblyName),
                new CLS_MetadatosSAT_BAL("").GetBookStructure(m_AssemblyName),
                new CLS_SolicitudUsuario_BAL("").GetBookStructure(m_AssemblyName),
                new CLS_Repaso_BAL("").GetBookStructure(m_AssemblyName),
                new CLS_BitacoraCanceladosSAT_BAL("").GetBookStructure(m_AssemblyName),
                new CLS_Analysis_BAL("").GetBookStructure(m_AssemblyName),
                new CLS_AnalysisDetail_BAL("").GetBookStructure(m_AssemblyName),
                new CLS_Incidents_BAL("").GetBookStructure(m_AssemblyName),
                new CLS_AnalysisLog_BAL("").GetBookStructure(m_AssemblyName),
                new CLS_MetadatosHistoricos_BAL("").GetBookStructure(m_AssemblyName),
                new ConstanciaSituacionFiscalBAL().GetBookStructure(m_AssemblyName),
                new OpinionCumplimientoBAL().GetBookStructure(m_AssemblyName),
                new BitacoraBAL().GetBookStructure(m_AssemblyName),
                new BitacoraOpinionCumplimientoBAL(EBookConnectionString).GetBookStructure(m_AssemblyName),
                new BitacoraSituacionFiscalBAL(EBookConnectionString).GetBookStructure(m_AssemblyName),
                new ThirdPartyLicensesBAL().GetBookStructure(m_AssemblyName),
                new CLS_CuadresDiariosBAL("").GetBookStructure(m_AssemblyName),
                new CLS_CFDIsFaltantesBAL("").GetBookStructure(m_AssemblyName)
            };
        }

        /// <summary>
        /// Installs everything inside the transactions opened on CHKConnections and commits only
        /// when every step has finished. It returns the base method's row count, or 0 when the
        /// property check skips the work.
        /// </summary>
        public override int ExecuteAssemblyBookStructure()
        {
            #region Code
            Int32 RowsAffected = 0;
            CLS_CHKConnections CHKConnections = new CLS_CHKConnections()
            {
                SystemConnectionString = EBookConnectionString,
                PassConnectionString = PasswordConnectionString,
                EstuderConnectionString = EstuderConnectionString
            };
            try
            {
                CHKConnections.StartConnectionsAndTransactions();
                // Reflection over the public properties of CHKConnections. The flag is true only
                // when all of them read null, so the block below runs when at least one is set.
                Boolean HasConnections = CHKConnections.GetType().GetProperties().All((p) => p.GetValue(CHKConnections) == null);
                if (!HasConnections)
                {
                    // Stored on the static SqlHelper field before any database step. The catch
                    // block tests this same field to decide on rollback.
                    LORVAVEX.EVRERA.DataAccess.SqlHelper.CHKConnections = CHKConnections;
                    RowsAffected = base.ExecuteAssemblyBookStructure();
                    // Each 500 ms pause separates one installation step from the next, about 1.5 s
                    // in all.
                    Thread.Sleep(500);
                    new CLS_CuadresGlobales_BAL("").GetOrCreateReportMetadatosVSCFDI2();
                    Thread.Sleep(500);
                    new CLS_BitacoraCanceladosSAT_BAL("").GetOrCreateDefaultSubsetBitacora();
                    Thread.Sleep(500);
                    VerifyStoredProcedures();
                    AlterFieldsOnIncidents();
                    this.AlterFieldTextAliasOnImpuestosTrasladosLocalesSAT(EBookConnectionString);
                    // Reached only if no step threw; any exception jumps to the catch block
                    // instead.
                    CHKConnections.CloseWithCommit();
                }
                return RowsAffected;
            }
            catch (Exception ex)
            {
                // Set at the publish step above, so a failure after that point rolls back the
                // local connection set.
                if (LORVAVEX.EVRERA.DataAccess.SqlHelper.CHKConnections != null)
                {
                    CHKConnections.CloseWithRollBack();
                }
                // Only the message is carried over, prefixed with the method name; for example
                // "Timeout expired" becomes "ExecuteAssemblyBookStructure: Timeout expired".
                throw new Exception(String.Format("ExecuteAssemblyBookStructure: {0}", ex.Message));
            }

            #endregion
        }

        /// <summary>
        /// Builds a menu tree through the Estuder connection string: root, then Operación &gt;
        /// Diaria with one EXE option, and Reportes with one EXE option and one SUBSET option.
        /// </summary>
        private void verifyAuditaNETMenu()
        {

            #region Code

            CLS_MenuInfo MenuId = new CLS_MenuInfo();
            MenuId.ParentId = 0;
            MenuId.ProgramCode = m_AssemblyNameAuditaNet;

            CLS_MENU MenuBL = new CLS_MENU() { ConnectionString = EstuderConnectionString };
            MenuBL.FindBy(MenuId);

            CLS_BitacoraCanceladosSAT_BAL Cancelados = new CLS_BitacoraCanceladosSAT_BAL("");
            // Fetched before any menu item is created because its Id becomes the target of the
            // "Cancelados Nuevos" option.
            CLS_SubsetInfo SubsetBitacora = Cancelados.GetOrCreateDefaultSubsetBitacora();

            // Parent 0 makes this the root item; its returned Id parents both branches.
            Int32 RaizId = MenuBL.CreateMenuItem(0, m_AssemblyNameAuditaNet, String.Empty, m_AssemblyNameAuditaNet);


            #region Operación


            Int32 Operacion = MenuBL.CreateMenuItem(RaizId, "Operación", String.Empty, m_AssemblyNameAuditaNet);
            Int32 Diaria = MenuBL.CreateMenuItem(Operacion, "Diaria", String.Empty, m_AssemblyNameAuditaNet);

            // With ProjectID 7 the arguments become "&USR &PASS ANRI 7"; the icon is stored as PNG
            // bytes.
            MenuBL.CreateMenuOption("6104020001", Diaria, "Solicitud Usuario", String.Empty, "EXE", String.Format("{0}", m_DefaultAuditaNETExe), String.Format("&USR &PASS ANRI {0}", this.ProjectID),
                                     CLS_Image.ConvertImageToByteArray(Properties.Resources.reviewallowuserstoeditranges_32x32, ImageFormat.Png), String.Empty, m_AssemblyNameAuditaNet);

            #endregion

            #region Reportes


            Int32 Reportes = MenuBL.CreateMenuItem(RaizId, "Reportes", String.Empty, m_AssemblyNameAuditaNet);

            MenuBL.CreateMenuOption("6102020002", Reportes, "Cuadres Globales", String.Empty, "EXE", String.Format("{0}", m_DefaultAuditaNETExe), String.Format("&USR &PASS ANRQ {0}", ProjectID),
                                     CLS_Image.ConvertImageToByteArray(Properties.Resources.Reports_icon, ImageFormat.Png), String.Empty, m_AssemblyNameAuditaNet);

            // A SUBSET option passes the subset Id where the EXE options pass an executable name.
            MenuBL.CreateMenuOption("6102020003", Reportes, "Cancelados Nuevos", String.Empty, "SUBSET", SubsetBitacora.Id,
                                     CLS_Image.ConvertImageToByteArray(Properties.Resources.Reports_icon, ImageFormat.Png), String.Empty, m_AssemblyNameAuditaNet);
            #endregion
            #endregion

        }

        private void VerifyAuditaNetRibbon()
        {
        }

        #region Methods
        /// <summary>
        /// Creates seven stored procedures in a fixed order with a 250 ms pause after each. The
        /// daily-squaring and missing-CFDI BAL instances are reused for their second procedure.
        /// </summary>
        private void VerifyStoredProcedures()
        {
            CLS_BitacoraCanceladosSAT_BAL BitacoraCanceladosSATBAL = new CLS_BitacoraCanceladosSAT_BAL("");
            BitacoraCanceladosSATBAL.CreateStoredProcedure_SP_INSERTINTO_BITACORACANCELADOS();
            Thread.Sleep(250);
            CLS_MetadatosSAT_BAL metadatosBAL = new CLS_MetadatosSAT_BAL("");
            // This builder and the historic one below are the only ones that receive ProjectID.
            metadatosBAL.CreateSPToBulkMetadata(this.ProjectID);
            Thread.Sleep(250);
            CLS_MetadatosHistoricos_BAL metadatosHistoricosBAL = new CLS_MetadatosHistoricos_BAL("");
            metadatosHistoricosBAL.CreateSPToBulkHistoricMetadata(this.ProjectID);
            Thread.Sleep(250);
            CLS_CuadresDiariosBAL dailySquaringBAL = new CLS_CuadresDiariosBAL("");
            dailySquaringBAL.CreateStoredProcedure_usp_CuadresDiariosMetadatosVsCFDIs();
            Thread.Sleep(250);
            CLS_CFDIsFaltantesBAL missingCFDIsBAL = new CLS_CFDIsFaltantesBAL("");
            missingCFDIsBAL.CreateStoredProcedure_usp_CFDIsFaltantes();
            Thread.Sleep(250);
            dailySquaringBAL.CreateStoredProcedure_SP_DailySquaringByTypeOfReceipt();
            Thread.Sleep(250);
            missingCFDIsBAL.CreateStoredProcedure_SP_MissingCFDIsByTypeOfReceipt();
            Thread.Sleep(250);
        }

        /// <summary>
        /// Delegates to UpdateColumns. The catch rethrows with the original stack, so a failure
        /// reaches ExecuteAssemblyBookStructure and triggers its rollback.
        /// </summary>
        private void AlterFieldsOnIncidents() {
            try
            {
                CLS_Incidents_BAL alterField = new CLS_Incidents_BAL("");

                alterField.UpdateColumns();
            }
            catch (Exception)
            {
                throw;
            }
        }

        /// <summary>
        /// Widens the TextAlias column of the table behind ImpuestosTrasladosLocalesSAT to
        /// nvarchar(250) when it is currently shorter.
        /// </summary>
        private void AlterFieldTextAliasOnImpuestosTrasladosLocalesSAT(String ConnectionString)
        {
            try
            {
                String TableName = "ImpuestosTrasladosLocalesSAT";
                CLS_MAESTRA maestraBL = new CLS_MAESTRA()
                {
                    ConnectionString = ConnectionString
                };
                // Maps the logical table name to its physical name. A blank result ends the method
                // without touching the database.
                String PhysicTableName = maestraBL.GetHeaderTableName(TableName);
                if (String.IsNullOrWhiteSpace(PhysicTableName)) return;

                // Two escapings for two contexts: a name like A'B]C becomes 'A''B]C' inside the
                // string literal and [A'B]]C] as the bracketed identifier.
                String QuotedTableName = PhysicTableName.Replace("'", "''");
                String BracketedTableName = PhysicTableName.Replace("]", "]]");

                StringBuilder SQL_Query = new StringBuilder();

                // The exists guard makes the statement rerunnable: once the column holds 250 or
                // more characters, nothing is altered.
                SQL_Query.AppendFormat("if exists(select * from information_schema.columns where table_name = '{0}' and column_name = 'TextAlias' and character_maximum_length < 250) begin ", QuotedTableName);
                SQL_Query.AppendFormat(" alter table [{0}] alter column [TextAlias] nvarchar(250);", BracketedTableName);
                SQL_Query.AppendLine("end");

                LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery(SQL_Query.ToString(), ConnectionString, 120);

            }
            catch (Exception)
            {
                // Rethrows unchanged, so the caller's catch applies its own rollback and message
                // prefix.
                throw;
            }
        }
        #endregion
    }
}
