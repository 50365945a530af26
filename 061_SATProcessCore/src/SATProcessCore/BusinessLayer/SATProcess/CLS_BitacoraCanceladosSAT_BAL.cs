/*
 * Manages the SAT cancellation log and sets up the catalog objects that present it. Record reads
 * and writes go through a data-access object that also owns the connection string. The other
 * methods build or reuse a book structure and field template, a "not seen" filter, a read-only
 * subset, and a stored procedure with a button that marks entries as seen. They also build a
 * report, with its own subset, over the DBBITACORA table in the Estuder database. Most GetOrCreate
 * methods look their object up by a fixed name or code and only build and save one when nothing is
 * found. GetOrCreateDefaultSubsetBitacora ties the subset, filter, procedure and button together,
 * and the report must exist before GetOrCreateSubsetCancelationLog can create its subset.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Text;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects;
using static LORVAVEX.EVRERA.GLOBAL;
using SATProcessCore.DataLayer.SATProcess;
using SATProcessCore.EntityObjects.SATProcess;

namespace SATProcessCore.BusinessLayer.SATProcess
{
    public class CLS_BitacoraCanceladosSAT_BAL
    {
        /// <summary>
        /// Holds the connection string; the ConnectionString property reads and writes it here, so
        /// there is no separate copy to keep in sync.
        /// </summary>
        private CLS_BitacoraCanceladosSAT_DAL BitacoraCanceladosSATDAL;
        /// <summary>
        /// Serves as the book name, header table name, template name and description.
        /// GetOrCreateDefaultSubsetBitacora also looks the book up by this name, so changing it
        /// stops that lookup from finding books created under the old value.
        /// </summary>
        public const string BookName = "BitacoraCanceladosSAT";
        /// <summary>
        /// Stamped on the template built in GetBookStructure.
        /// </summary>
        public const string TemplateVersion = "1.0.0.2";

        /// <summary>
        /// Setting this redirects the data-access object itself, so later record calls and the
        /// parameterless CreateStoredProcedure overload use the new connection.
        /// </summary>
        public string ConnectionString
        {
            get
            {
                return BitacoraCanceladosSATDAL.ConnectionString;
            }
            set
            {
                BitacoraCanceladosSATDAL.ConnectionString = value;
            }
        }

        #region Constructors

        public CLS_BitacoraCanceladosSAT_BAL(string connectionString = "")
        {
            // A null, empty or whitespace argument falls back to CONFIG.SystemConnectionString.
            string strConnectionString = String.IsNullOrWhiteSpace(connectionString) ? CONFIG.SystemConnectionString : connectionString;

            BitacoraCanceladosSATDAL = new CLS_BitacoraCanceladosSAT_DAL(strConnectionString);
        }

        public CLS_BitacoraCanceladosSAT_Info GetEntityObject(int id)
        {
            return BitacoraCanceladosSATDAL.GetEntityObject(id);
        }


        /// <summary>
        /// Inserts when ID is 0 and updates otherwise. A null argument returns 0, and a new record
        /// returns whatever Insert returns. An update returns the record's existing ID, or 0 when
        /// Update returns 0 or less: with ID 12, an Update result of 1 gives 12 and a result of 0
        /// gives 0. Any non-zero ID, including a negative one, takes the update path.
        /// </summary>
        public int Save(CLS_BitacoraCanceladosSAT_Info bitacoraCanceladosSAT)
        {
            if (bitacoraCanceladosSAT == null)
                return 0;

            if (bitacoraCanceladosSAT.ID == 0)
                return BitacoraCanceladosSATDAL.Insert(bitacoraCanceladosSAT);
            else if (BitacoraCanceladosSATDAL.Update(bitacoraCanceladosSAT) <= 0)
                return 0;

            return bitacoraCanceladosSAT.ID;
        }

        public int Delete(int id)
        {
            return BitacoraCanceladosSATDAL.Delete(id);
        }

        /// <summary>
        /// Targets the connection currently held by the data-access object.
        /// </summary>
        public void CreateStoredProcedure_SP_INSERTINTO_BITACORACANCELADOS()
        {
            BitacoraCanceladosSATDAL.CreateStoredProcedure_SP_INSERTINTO_BITACORACANCELADOS(this.ConnectionString);
        }

        public void CreateStoredProcedure_SP_INSERTINTO_BITACORACANCELADOS(string connection_string)
        {
            BitacoraCanceladosSATDAL.CreateStoredProcedure_SP_INSERTINTO_BITACORACANCELADOS(connection_string);
        }

        public CLS_ProceduresDbInfo GetOrCreateSP_MARCAR_CANCELADOS_COMO_VISTOS()
        {
            string strName = "MARCAR_CANCELADOS_COMO_VISTOS";
            CLS_ProceduresDbBAL bal = new CLS_ProceduresDbBAL();
            CLS_ProceduresDbInfo info = bal.GetEntityObjectsByName(strName);
            if (info == null)
            {
                info = new CLS_ProceduresDbInfo()
                {
                    Name = strName,
                    Code = "Procedure_" + strName,
                    Description = "Marcar comprobantes cancelados como vistos",
                    StoredProcedure = $"update BitacoraCanceladosSAT set Visto = 1, FechaVisto = GETDATE(), VistoPor = @username where NUM_DOC>0 and isnull(Visto, 0) = 0"
                };
                // The new Id is needed below to attach the parameter, and the button method
                // rejects a procedure whose Id is 0 or less.
                info.Id = bal.Save(info);


                // Guarda Parametros
                string strParameter1 = "@USERNAME";

                CLS_ProgramParametersBAL tempBAL = new CLS_ProgramParametersBAL();
                CLS_ProgramParametersInfo tempInfo = tempBAL.GetEntityObjects(strParameter1, info.Id);
                // The parameter is registered only if the save produced a positive Id and no
                // parameter with this name exists for that procedure. It is mandatory and bound to
                // the current-user environment variable.
                if (tempInfo == null && info.Id > 0)
                {

                    tempInfo = new CLS_ProgramParametersInfo();
                    tempInfo.Name = strParameter1;
                    tempInfo.Description = "Nombre";
                    tempInfo.Comparator = "=";
                    tempInfo.FieldType = "TEXTO";
                    tempInfo.Type = "ENTRADA";
                    tempInfo.EnvironmentVariable = (int)LORVAVEX.MINETRA.CoreFoundation.Common.EntityObjects.CLS_EnvironmentVariables.eVariable.Usuario;
                    tempInfo.Mandatory = true;
                    tempInfo.ProcedureId = info.Id;

                    tempInfo.Id = tempBAL.Save(tempInfo);
                }

                // Runs whether or not the parameter was saved.
                bal.UpdateBaseStoredProcedure(info);
            }
            return info;
        }

        /// <summary>
        /// Returns null without touching the catalog when either argument is null or has an Id of 0
        /// or less. The lookup key is only program name, section and prompt, so an existing button
        /// is returned as is even if it points at another subset or procedure. Only a missing
        /// button is created, linked to the procedure Id as text and to the subset Id. Errors are
        /// rethrown with the method name prefixed and the original kept as the inner exception.
        /// </summary>
        public CLS_ButtonInfo GetOrCreateButton_MarcarCanceladosComoVistos(CLS_SubsetInfo subset_info, CLS_ProceduresDbInfo procedure_info)
        {
            try
            {
                if (subset_info == null || subset_info.Id <= 0 || procedure_info == null || procedure_info.Id <= 0) return null;

                CLS_Button bal = new CLS_Button();
                string strPromptBoton = "Marcar como vistos";

                CLS_ButtonInfo info = new CLS_ButtonInfo();
                info.ProgramName = CLS_ButtonInfo.eProgramName.CLS_iBookManager.ToString();
                info.ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.CmdProcedimientos.ToString();
                info.Prompt = strPromptBoton;
                // The object built above only carries the lookup key; it is replaced by the lookup
                // result, which is null when no button matches.
                info = bal.GetEntityObject(info.ProgramName, info.ProgramSectionName, info.Prompt);
                if (info == null)
                {
                    info = new CLS_ButtonInfo
                    {
                        ProgramName = CLS_ButtonInfo.eProgramName.CLS_iBookManager.ToString(),
                        ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.CmdProcedimientos.ToString(),
                        Prompt = strPromptBoton,
                        Description = "Marca los comprobantes cancelados como vistos",
                        ProcessType = CLS_ButtonInfo.eType.StoredProcedure,
                        MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.Procedimiento,
                        UpdateAfterExecution = true,
                        Enabled = true,
                        OptionTypeId = procedure_info.Id.ToString(),
                        IdConfiguracion = subset_info.Id
                    };
                    info.Id = bal.Save(info);
                }
                return info;
            }
            catch (Exception err)
            {
                throw new Exception("GetOrCreateButton_MarcarCanceladosComoVistos: " + err.Message, err);
            }
        }

        /// <summary>
        /// The procedure must be obtained first because the button stores its Id; if that Id is 0
        /// or less, the button step does nothing. The returned button is discarded.
        /// </summary>
        public void AddButton_MarcarCanceladosComoVistos(CLS_SubsetInfo subset_info)
        {
            CLS_ProceduresDbInfo procedure_info = GetOrCreateSP_MARCAR_CANCELADOS_COMO_VISTOS();
            GetOrCreateButton_MarcarCanceladosComoVistos(subset_info, procedure_info);
        }

        public DataTable GetAllBitacora(string companyName)
        {
            return BitacoraCanceladosSATDAL.GetAllBitacora(companyName);
        }

        /// <summary>
        /// Combines a book description (header table BookName, detail table
        /// BitacoraCanceladosSATDET) with a template holding the field list and TemplateVersion.
        /// Any failure is rethrown with the method name prefixed to the message.
        /// </summary>
        public CLS_BookStructure GetBookStructure(string assemblyName)
        {
            try
            {
                var bookInfo = new CLS_BookInfo()
                {
                    Description = BookName,
                    HeaderTableName = BookName,
                    DetailTableName = "BitacoraCanceladosSATDET",
                    IsForModule = true,
                    Name = BookName
                };

                var template = new CLS_Template(BookName)
                {
                    Description = BookName,
                    Fields = GetTemplateFieldCollection(),
                    Version = TemplateVersion
                };

                return new CLS_BookStructure(assemblyName, bookInfo, BookName, template);
            }
            catch (Exception err)
            {
                throw new Exception("GetBookStructure: " + err.Message);
            }
        }
        /// <summary>
        /// Builds 15 header ('E') fields stacked in one column at X 5. Field k, counting from 0,
        /// sits at Y = 5 + 20k with TabIndex 5k, so VistoPor, the 15th field, lands at Y 285 and
        /// TabIndex 70. Inserting a field means shifting the Y and TabIndex of every later field to
        /// keep the spacing and tab order. Length is set only on TEXTO fields.
        /// </summary>
        public CLS_Template_Field_Collection GetTemplateFieldCollection()
        {
            CLS_Template_Field_Collection li = new CLS_Template_Field_Collection();

            // The same variable is reused for each field, but every assignment creates a new
            // object, so the collection holds distinct entries.
            CLS_Template_Fields ti = new CLS_Template_Fields()
            {
                SectionType = 'E',
                FieldType = "TEXTO",
                FieldName = "RFCEmisor",
                Description = "RFC Emisor",
                Coord_X = 5,
                Coord_Y = 5,
                Width = 112,
                Length = 20,
                TabIndex = 0
            };

            li.Add(ti);

            ti = new CLS_Template_Fields()
            {
                SectionType = 'E',
                FieldType = "TEXTO",
                FieldName = "RazonSocialEmisor",
                Description = "Razon Social Emisor",
                Coord_X = 5,
                Coord_Y = 25,
                Width = 112,
                Length = 256,
                TabIndex = 5,
            };

            li.Add(ti);

            ti = new CLS_Template_Fields()
            {
                SectionType = 'E',
                FieldType = "TEXTO",
                FieldName = "RFCReceptor",
                Description = "RFC Receptor",
                Coord_X = 5,
                Coord_Y = 45,
                Width = 112,
                Length = 20,
                TabIndex = 10
            };

            li.Add(ti);

            ti = new CLS_Template_Fields()
            {
                SectionType = 'E',
                FieldType = "TEXTO",
                FieldName = "RazonSocialReceptor",
                Description = "Razon Social Receptor",
                Coord_X = 5,
                Coord_Y = 65,
                Width = 112,
                Length = 256,
                TabIndex = 15
            };

            li.Add(ti);

            ti = new CLS_Template_Fields()
            {
                SectionType = 'E',
                FieldType = "TEXTO",
                FieldName = "TipoComprobante",
                Description = "Tipo Comprobante",
                Coord_X = 5,
                Coord_Y = 85,
                Width = 112,
                Length = 50,
                TabIndex = 20
            };

            li.Add(ti);

            ti = new CLS_Template_Fields()
            {
                SectionType = 'E',
                FieldType = "TEXTO",
                FieldName = "Serie",
                Description = "Serie",
                Coord_X = 5,
                Coord_Y = 105,
                Width = 112,
                Length = 50,
                TabIndex = 25
            };

            li.Add(ti);

            ti = new CLS_Template_Fields()
            {
                SectionType = 'E',
                FieldType = "TEXTO",
                FieldName = "Folio",
                Description = "Folio",
                Coord_X = 5,
                Coord_Y = 125,
                Width = 112,
                Length = 50,
                TabIndex = 30
            };

            li.Add(ti);

            ti = new CLS_Template_Fields()
            {
                SectionType = 'E',
                FieldType = "TEXTO",
                FieldName = "UUID",
                Description = "UUID",
                Coord_X = 5,
                Coord_Y = 145,
                Width = 112,
                Length = 40,
                TabIndex = 35
            };

            li.Add(ti);

            ti = new CLS_Template_Fields()
            {
                SectionType = 'E',
                FieldType = "NUMERO",
                FieldName = "Total",
                Description = "Total",
                Coord_X = 5,
                Coord_Y = 165,
                Width = 112,
                TabIndex = 40,
                Letter = "A",
            };

            li.Add(ti);

            ti = new CLS_Template_Fields()
            {
                SectionType = 'E',
                FieldType = "FECHA",
                FieldName = "FechaEmision",
                Description = "Fecha Emision",
                Coord_X = 5,
                Coord_Y = 185,
                Width = 112,
                TabIndex = 45
            };

            li.Add(ti);

            ti = new CLS_Template_Fields()
            {
                SectionType = 'E',
                FieldType = "FECHA",
                FieldName = "FechaTimbrado",
                Description = "Fecha Timbrado",
                Coord_X = 5,
                Coord_Y = 205,
                Width = 112,
                TabIndex = 50
            };

            li.Add(ti);

            ti = new CLS_Template_Fields()
            {
                SectionType = 'E',
                FieldType = "FECHA",
                FieldName = "FechaCancelacion",
                Description = "Fecha Cancelación",
                Coord_X = 5,
                Coord_Y = 225,
                Width = 112,
                TabIndex = 55,
            };

            li.Add(ti);

            // Visto, FechaVisto and VistoPor are the columns the mark-as-seen procedure writes,
            // and all three are hidden on the form.
            ti = new CLS_Template_Fields()
            {
                SectionType = 'E',
                FieldType = "SINO",
                FieldName = "Visto",
                Description = "Visto",
                Coord_X = 5,
                Coord_Y = 245,
                Width = 112,
                TabIndex = 60,
                Hide = true
            };

            li.Add(ti);

            ti = new CLS_Template_Fields()
            {
                SectionType = 'E',
                FieldType = "FECHA",
                FieldName = "FechaVisto",
                Description = "Fecha visto",
                Coord_X = 5,
                Coord_Y = 265,
                Width = 112,
                TabIndex = 65,
                Hide = true
            };

            li.Add(ti);

            ti = new CLS_Template_Fields()
            {
                SectionType = 'E',
                FieldType = "TEXTO",
                FieldName = "VistoPor",
                Description = "Visto por",
                Coord_X = 5,
                Coord_Y = 285,
                Width = 112,
                Length = 200,
                TabIndex = 70,
                Hide = true
            };

            li.Add(ti);

            return li;
        }

        /// <summary>
        /// Returns null when the book cannot be loaded. Otherwise it searches for a filter named
        /// CanceladosNoVistos on the book's template and returns the first match. If none exists,
        /// it saves a new one whose condition ISNULL([Visto],0) = '0' mirrors the procedure's
        /// isnull(Visto, 0) = 0, so rows marked as seen drop out of the filtered view. The new
        /// filter's Id is whatever Save returns.
        /// </summary>
        public CLS_TemplateFilters GetOrCreateFilterVistos(int book_id)
        {
            try
            {
                CLS_BookInfo book_info = new CLS_Book().GetBook(book_id);
                if (book_info == null) return null;

                string description = "CanceladosNoVistos";
                CLS_TemplateFilters filter_info = new CLS_TemplateFilters()
                {
                    FilterDescription = description,
                    TemplateId = book_info.TemplateId
                };
                List<CLS_TemplateFilters> li = CLS_TemplateFilters.FindBy(filter_info);
                if (li != null && li.Count > 0)
                    return li[0];

                filter_info = new CLS_TemplateFilters()
                {
                    FilterDescription = description,
                    FilterSelection = "ISNULL([Visto],0) = '0'",
                    TemplateId = book_info.TemplateId,
                    ModifiedQuery = true,
                    FilterCollection = new List<CLS_TemplateFilters_Detail>()
                };

                // A single detail row describes the same test on Visto for the @ftro1 variable,
                // joined with Y.
                CLS_TemplateFilters_Detail di = new CLS_TemplateFilters_Detail();
                di.VariableName = "@ftro1";
                di.FieldName = "Visto";
                di.FieldDescription = "Visto";
                di.Concatena = "Y";
                di.Operator = "=";
                di.SectionType = "E";
                di.FieldBookType = "SINO";

                filter_info.FilterCollection.Add(di);
                filter_info.FilterId = filter_info.Save();
                return filter_info;
            }
            catch (Exception err)
            {
                throw new Exception("GetOrCreateFilterVistos: " + err.Message);
            }
        }


        /// <summary>
        /// Returns the subset coded SUBBitacoraCanceladosSAT, creating it if needed. An existing
        /// subset whose FilterId is 0 or less gets the CanceladosNoVistos filter, using its
        /// SourceId as the book Id, and is saved again. A new subset is read-only over the book
        /// found by BookName; null is returned if that book does not exist, and FilterId stays 0 if
        /// no filter could be obtained. Both paths end by ensuring the mark-as-seen procedure and
        /// button, which are looked up before being created.
        /// </summary>
        public CLS_SubsetInfo GetOrCreateDefaultSubsetBitacora()
        {
            try
            {
                CLS_SubSet subsetBAL = new CLS_SubSet();
                var subSet = subsetBAL.GetSubSetConfiguration("SUBBitacoraCanceladosSAT");

                if (subSet != null)
                {
                    if (subSet.FilterId <= 0)
                    {
                        CLS_TemplateFilters filter_info = GetOrCreateFilterVistos(subSet.SourceId);
                        if (filter_info != null && filter_info.FilterId > 0)
                        {
                            subSet.FilterId = filter_info.FilterId;
                            subsetBAL.Save(subSet);
                        }
                    }
                    AddButton_MarcarCanceladosComoVistos(subSet);
                    return subSet;
                }

                int bookID = new CLS_Book().GetId(BookName);
                if (bookID <= 0) return null;

                // Se requiere crear el subconjunto con el filtro CanceladosNoVistos
                int filterID = 0;
                CLS_TemplateFilters filter_no_vistos = GetOrCreateFilterVistos(bookID);
                if (filter_no_vistos != null && filter_no_vistos.FilterId > 0)
                {
                    filterID = filter_no_vistos.FilterId;
                }
                subSet = new CLS_SubsetInfo
                {
                    Code = "SUBBitacoraCanceladosSAT",
                    Title = "SUBCONJUNTO DE BITACORA DE CANCELADOS SAT",
                    SourceType = CLS_SubsetInfo.eSubSetSourceType.Bitacora,
                    SourceId = bookID,
                    AllowNew = false,
                    AllowEdit = false,
                    AllowDelete = false,
                    AllowEditOnGrid = false,
                    ReadOnly = true,
                    DisplayExcelButton = false,
                    MultiSelect = false,
                    DisplayPreviewButton = false,
                    DisplayEmailButton = false,
                    GenerateFile = CLS_SubsetInfo.eSubSetGenerateFile.No_Generar,
                    FilterId = filterID,
                    Processes = new List<CLS_SubsetProcessInfo>()
                };

                // The button step checks this saved Id; a save returning 0 or less leaves the
                // subset without a button.
                subSet.Id = subsetBAL.Save(subSet);
                AddButton_MarcarCanceladosComoVistos(subSet);
                return subSet;
            }
            catch (Exception err)
            {
                throw new Exception("GetOrCreateDefaultSubsetBitacora: " + err.Message);
            }
        }


        /// <summary>
        /// Reuses the report named CancelationLog or starts a new one, then overwrites its name,
        /// description, type and SQL. The query reads date, description and user from the Estuder
        /// log table for SATPROCESS entries of VERIFICACIONCANCELADOSAUTO. Changes are saved only
        /// when ActualizarPorChk is true. The result is the report's own Id when positive,
        /// otherwise Save's result, otherwise 0; an existing report with Id 7 and ActualizarPorChk
        /// false returns 7 without saving the new definition.
        /// </summary>
        public int GetOrCreateReportSATProcessCancelationLog()
        {
            try
            {

                int reportId = 0;
                CLS_ReportBAL reportBAL = new CLS_ReportBAL();
                string strName = "CancelationLog";

                StringBuilder SQLBuilder = new StringBuilder();

                SQLBuilder.AppendLine($@"SELECT FHABITA AS [FECHA VERIFICACION], DESCBITA AS [DESCRIPCION], USRNAMEBITA AS [USUARIO]");
                // A null DbEstuder is treated as empty, and every ] is doubled so the configured
                // name stays inside one bracket-quoted identifier.
                SQLBuilder.AppendLine($@"FROM [{(CONFIG.DbEstuder ?? "").Replace("]", "]]")}].[DBO].[DBBITACORA] WHERE MODUBITA = 'SATPROCESS' AND FORMBITA = 'VERIFICACIONCANCELADOSAUTO'");

                string strQuery = SQLBuilder.ToString();

                //Si existia previamente lo modificaremos 
                CLS_ReportInfo reportInfo = reportBAL.GetReport(strName);
                if (reportInfo == null || reportInfo.Id <= 0)
                {
                    reportInfo = new CLS_ReportInfo();
                }

                reportInfo.Name = strName;
                reportInfo.Description = $"Procedimiento para obtener los registros de la verificacion de cancelados";
                reportInfo.ReportType = CLS_ReportInfo.eReportType.ReportesDeLosModulos;
                reportInfo.SQLStatement = strQuery;
                // The report is saved with an empty question list.
                var lstReportQuestionInfo = new List<CLS_ReportQuestionInfo>();

                if (reportInfo.ActualizarPorChk)
                {
                    reportId = reportBAL.Save(reportInfo, lstReportQuestionInfo);
                }

                if (reportInfo.Id > 0)
                {
                    reportId = reportInfo.Id;
                }
                return reportId;

            }
            catch (Exception err)
            {
                throw new Exception("GetOrCreateReportSATProcessCancelationLog: " + err.Message);
            }

        }

        /// <summary>
        /// Returns an existing subset coded SubSetCancelationLog untouched. Otherwise the
        /// CancelationLog report must already exist, so GetOrCreateReportSATProcessCancelationLog
        /// has to run first; without a report with a positive Id, this returns null. The new subset
        /// is read-only, unfiltered and sourced from that report.
        /// </summary>
        public CLS_SubsetInfo GetOrCreateSubsetCancelationLog()
        {
            try
            {

                string code = "SubSetCancelationLog";
                CLS_SubSet subsetBAL = new CLS_SubSet();
                CLS_SubsetInfo subSet = subsetBAL.GetSubSetConfiguration(code);
                if (subSet != null)
                    return subSet;

                CLS_ReportInfo reportInfo = new CLS_ReportBAL().GetReport("CancelationLog");
                int reportID = reportInfo == null ? 0 : reportInfo.Id;

                if (reportID <= 0)
                    return null;

                subSet = new CLS_SubsetInfo
                {
                    Code = code,
                    Title = "SUBCONJUNTO DE BITACORA DE CANCELACIONES",
                    SourceType = CLS_SubsetInfo.eSubSetSourceType.Reporte,
                    SourceId = reportID,
                    AllowNew = false,
                    AllowEdit = false,
                    AllowDelete = false,
                    AllowEditOnGrid = false,
                    ReadOnly = true,
                    DisplayExcelButton = false,
                    MultiSelect = false,
                    DisplayPreviewButton = false,
                    DisplayEmailButton = false,
                    GenerateFile = CLS_SubsetInfo.eSubSetGenerateFile.No_Generar,
                    FilterId = 0,
                    Processes = new List<CLS_SubsetProcessInfo>()
                };

                subSet.Id = subsetBAL.Save(subSet);

                return subSet;

            }
            catch (Exception err)
            {

                throw new Exception("GetOrCreateSubsetCancelationLog: " + err.Message);
            }
        }
        #endregion


    }
}
