/*
 * Business-layer wrapper for incident records of historic analyses, where most methods forward to
 * one data-access object built in the constructor and exposed through ConnectionString. The two
 * GetIncidents overloads do not use that object; they read the historics configuration, check the
 * current user's project permissions by the user's initials, and open a separate data-access
 * object on each permitted project's eBook connection string. GetBookStructure assembles a book
 * description whose template fields come from GetTemplateFieldCollection. That method parses a
 * fixed list of comma-separated definition strings into field objects carrying position, type,
 * size and flags.
 */
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;

namespace SATProcessCore.BusinessLayer.Historics
{
    public class CLS_Incidents_BAL
    {
        /// <summary>
        /// Used as the book's name and description, its header table name and the template name in
        /// GetBookStructure.
        /// </summary>
        public const String BookName = "AnalysisIncidents";

        /// <summary>
        /// Created once per instance and shared by every forwarding method (GetEntityObject, Save,
        /// Delete, UpdateColumns and the rest), so they all use the same connection.
        /// </summary>
        private SATProcessCore.DataLayer.Historics.CLS_Incidents_DAL IncidentsDAL;

        /// <summary>
        /// Reads and writes go straight to the shared data-access object, so changing this
        /// retargets every forwarding method but not GetIncidents, which builds its own data-access
        /// objects.
        /// </summary>
        public string ConnectionString
        {
            get
            {
                return IncidentsDAL.ConnectionString;
            }
            set
            {
                IncidentsDAL.ConnectionString = value;
            }
        }


        // La version business debe actualizarse cuando se agreguen campos en sitio a la clase
        private String TemplateVersion = "1.0.0.2";
        

        /// <summary>
        /// The connection string is handed to the data-access object as given, and the default
        /// value is passed through the same way.
        /// </summary>
        public CLS_Incidents_BAL(String ConnectionString="")
        {
            IncidentsDAL = new DataLayer.Historics.CLS_Incidents_DAL(ConnectionString);
        }


        /// <summary>
        /// Obtiene la incidencia por su id
        /// </summary>
        public SATProcessCore.EntityObjects.Historics.CLS_Incidents_Info GetEntityObject(int Id)
        {
            // The catch blocks in these forwarding methods only rethrow with the original stack,
            // so callers see the data layer's exceptions unchanged.
            try
            {
                return IncidentsDAL.GetEntityObject(Id);
            }
            catch (Exception)
            {
                throw;
            }
        }

        public SATProcessCore.EntityObjects.Historics.CLS_Incidents_Info GetEntityObject(DataRow row)
        {
            try
            {
                return IncidentsDAL.GetEntityObject(row);
            }
            catch (Exception)
            {
                throw;
            }
        }

        /// <summary>
        /// Obtiene las incidencias 
        /// </summary>
        /// <param name="ProjecID">id del proyecto del cual sacara las incidencias del analisis</param>
        /// <param name="AnalysisID">id del analisis</param>
        public DataTable GetIncidents(int ProjecID, int AnalysisID)
        {
            try
            {
                // An analysis id of zero or less skips every lookup and falls through to the null
                // return below.
                if (AnalysisID > 0)
                {
                    var historicsConfigurationBAL = new SATProcessCore.BusinessLayer.Configuration.Historics.CLS_HistoricsConfiguration_BAL();
                    var configuration = historicsConfigurationBAL.GetConfiguration();
                    if (configuration == null || configuration.HistoricProjects == null ||
                            configuration.HistoricProjects.Count <= 0)
                    {
                        return null;
                    }

                    //proyecto del cual se va a sacar las incidencias del analisis
                    var HistoricProjecInfo = configuration.HistoricProjects.Find(x => x.ID == ProjecID);
                    // Null here means the configuration has no project whose ID equals ProjecID.
                    if (HistoricProjecInfo == null)
                    {
                        return null;
                    }


                    // Permissions are looked up for the globally stored current user, not for a
                    // user passed in, so the result depends on who is signed in.
                    var readerPermisions = SATProcessCore.BusinessLayer.Permissions.CLS_ProjectPermissionFactory_BAL.GetPermissionsInstance();
                    //permisos del usuario ligado a los proyectos
                    var userPermissions = readerPermisions.GetByUserInitials(LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales);

                    if (userPermissions == null || userPermissions.Projects.Count <= 0)
                    {
                        return null;
                    }

                    //verificamos que el usuario tenga el permiso del analisis
                    var projectUserPermission = userPermissions.Projects.Find(x => x.Id == HistoricProjecInfo.ID);
                    // The user must hold a permission entry for the same project id; otherwise the
                    // caller gets null rather than an error.
                    if (projectUserPermission == null)
                    {
                        return null;
                    }

                    // The query runs against the permitted project's eBook database, not the
                    // connection held by this instance.
                    var dal = new DataLayer.Historics.CLS_Incidents_DAL(projectUserPermission.EbookConnectionString);

                    return dal.GetIncidents(AnalysisID);
                   
                }

                // Each rejected case (bad id, missing configuration, project or permission)
                // returns null, so callers cannot tell them apart.
                return null;
            }
            catch (Exception)
            {
                throw;
            }
        }



        /// <summary>
        /// Collects incidents from every configured historic project the current user may access,
        /// in project-name order, into one table.
        /// </summary>
        public DataTable GetIncidents()
        {
            try
            {
                var historicsConfigurationBAL = new SATProcessCore.BusinessLayer.Configuration.Historics.CLS_HistoricsConfiguration_BAL();
                var configuration = historicsConfigurationBAL.GetConfiguration();
                if (configuration == null || configuration.HistoricProjects == null || configuration.HistoricProjects.Count <= 0)
                {
                    return null;
                }

                var readerPermisions = SATProcessCore.BusinessLayer.Permissions.CLS_ProjectPermissionFactory_BAL.GetPermissionsInstance();
                //permisos del usuario ligado a los proyectos
                var userPermissions = readerPermisions.GetByUserInitials(LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales);
     
                if (userPermissions == null || userPermissions.Projects.Count <= 0)
                {
                    return null;
                }


                // If configuration and permissions exist but no project matches or all results are
                // empty, the caller gets this empty table instead of null.
                var tableResults = new DataTable();
                //Recorremos los proyectos del configurador
                foreach (var iHistoricProject in configuration.HistoricProjects.OrderBy(x => x.Name))
                {
                    //Comparamos los permisos de acceso contra los proyectos configurados
                    var projectUserPermission = userPermissions.Projects.Find(x => x.Id == iHistoricProject.ID);
                    // A permission entry with Id 0 is treated the same as having no permission for
                    // the project.
                    if (projectUserPermission == null || projectUserPermission.Id == 0)
                    {
                        continue;
                    }

                    var dal = new DataLayer.Historics.CLS_Incidents_DAL(projectUserPermission.EbookConnectionString);
                   
                    // Passes 0 as the analysis id, a value the other overload never forwards
                    // because it returns null for ids of zero or less.
                    var tableResult = dal.GetIncidents(0);
                    if (tableResult != null && tableResult.Rows.Count > 0)
                    {
                        // DataTable.Merge adds the incoming schema to the initially schema-less
                        // table on the first merge, then appends rows; rows are matched and
                        // overwritten only if the tables define a primary key.
                        tableResults.Merge(tableResult);
                    }
                }

                return tableResults;
            }
            catch (Exception ex)
            {
                // The new exception carries only the prefixed message text, without the original
                // exception as its inner exception.
                throw new Exception("GetIncidents: " + ex.Message);
            }
        }


        public List<SATProcessCore.EntityObjects.Historics.CLS_Incidents_Info> GetEntityObjectList(int AnalysisDetailID)
        {
            try
            {
                return IncidentsDAL.GetEntityObjectList(AnalysisDetailID);
            }
            catch (Exception)
            {
                throw;
            }
        }

        public int GetId(int analysisDetailId, string uuid)
        {
            return IncidentsDAL.GetId(analysisDetailId, uuid);
        }


        /// <summary>
        /// An ID of 0 marks a new record, so the result is whatever Insert returns; any other ID is
        /// treated as an update of an existing row.
        /// </summary>
        public int Save(SATProcessCore.EntityObjects.Historics.CLS_Incidents_Info Incident)
        {
            try
            {
                if (Incident.ID == 0)
                {
                    return IncidentsDAL.Insert(Incident);
                }
                else
                {
                    var retVal = IncidentsDAL.Update(Incident);
                    // The result is the incident's own ID when Update reports at least one
                    // affected row, and 0 otherwise, so 0 signals failure for both paths.
                    return retVal > 0 ? Incident.ID : 0;
                }
            }
            catch (Exception)
            {
                throw;
            }
        }
       

        public int Delete(int Id)
        {
            try
            {
                return IncidentsDAL.Delete(Id);
            }
            catch (Exception)
            {
                throw;
            }
        }


        public bool UpdateColumns()
        {
            try
            {
                return IncidentsDAL.UpdateColumns();
            }
            catch (Exception)
            {
                throw;
            }
        }

        public bool ExistIncidence(string uuid)
        {
            try
            {
                return IncidentsDAL.ExistIncidence(uuid);
            }
            catch (Exception)
            {
                throw;
            }
        }


        #region  B A C K U P 


        public DataTable GetAllIncidentsByHistoricMetadata(SATProcessCore.EntityObjects.Historics.CLS_AnalysisDetail_Info detail)
        {
            try
            {
                return IncidentsDAL.GetAllIncidentsByHistoricMetadata(detail);
            }
            catch (Exception)
            {
                throw;
            }
        }
        #endregion
        #region  E M I T I D O S

        /// <summary>
        /// Estructura del Libro
        /// </summary>
        public CLS_BookStructure GetBookStructure(String AssemblyName)
        {
            try
            {
                CLS_BookInfo iBook = new CLS_BookInfo
                {
                    Description = BookName,
                    IsForModule = true,
                    Name = BookName,
                    HeaderTableName = BookName,
                    DetailTableName = "AnalysisIncidentsDetail"
                };
                CLS_Template iTemplate = new CLS_Template(BookName)
                {
                    Description = BookName,
                    Fields = GetTemplateFieldCollection(),
                    Version = TemplateVersion
                };

                return new CLS_BookStructure(AssemblyName,iBook, BookName, iTemplate);
            }
            catch (Exception ex)
            {
                // Unlike GetIncidents, this wrapper keeps the original exception as the inner
                // exception.
                throw new Exception("GetBookStructure:  " + ex.Message, ex);
            }
        }


        /// <summary>
        /// Each definition string is split on commas into sixteen positions: X, Y, field name,
        /// description, type, letter, width, length, mandatory, base field, hide, multiline,
        /// read-only, e-mail, default value and section, so descriptions must not contain commas.
        /// </summary>
        public CLS_Template_Field_Collection GetTemplateFieldCollection()
        {
            var Fields = new CLS_Template_Field_Collection();
            List<String> DefinitionStringTemplate = new List<string>();
            // TabIndex grows by TabIndexJumper before each field is assigned, so the fifteen
            // fields get 4, 8, … up to 60.
            int TabIndex = 0;
            int TabIndexJumper = 4;

            // Traced through the parser: X 0, Y 20, name AnalysisDetailID, type NUMERO with letter
            // A, width 112, length 50, not mandatory, no base field, all flags off, empty default,
            // section E.
            DefinitionStringTemplate.Add(string.Format("{0},{1},{2},ID de Detalle,Numero,A,{3},{4},No,0,No,No,No,No,,E",
                0, 20, "AnalysisDetailID", 112, 50));
            DefinitionStringTemplate.Add(string.Format("{0},{1},{2},Fecha de Identificacion,Fecha,,{3},{4},No,0,No,No,No,No,,E",
                0, 60, "IdentificationDate", 112, 50));
            DefinitionStringTemplate.Add(string.Format("{0},{1},{2},UUID,Texto,,{3},{4},No,0,No,No,No,No,,E",
                0, 100, "UUID", 112, 50));
            DefinitionStringTemplate.Add(string.Format("{0},{1},{2},Fecha de Facturacion,Fecha,,{3},{4},No,0,No,No,No,No,,E",
                0, 140, "BillingDate", 112, 50));
            DefinitionStringTemplate.Add(string.Format("{0},{1},{2},Total,Numero,B,{3},{4},No,0,No,No,No,No,,E",
                0, 180, "Total", 112, 50));
            DefinitionStringTemplate.Add(string.Format("{0},{1},{2},Estatus Comprobante,Numero,C,{3},{4},No,0,No,No,No,No,,E",
                0, 220, "InvoiceStatus", 112, 50));

            DefinitionStringTemplate.Add(string.Format("{0},{1},{2},Origen Comprobante,Texto,,{3},{4},No,0,No,No,No,No,,E",
                0, 260, "InvoiceOrigin", 112, 100));


            // The width here is 110 rather than the 112 used by the other fields.
            DefinitionStringTemplate.Add(string.Format("{0},{1},{2},Incorporado,SINO,,{3},{4},No,0,No,No,No,No,,E",
                0, 300, "Incorporated", 110, 50));


            // Xml and ImportationMessage get a length of 4000 so they can hold long text.
            DefinitionStringTemplate.Add(string.Format("{0},{1},{2},Xml,Texto,,{3},{4},No,0,No,No,No,No,,E",
                0, 340, "Xml", 112, 4000));

            DefinitionStringTemplate.Add(string.Format("{0},{1},{2},Mensaje de Importacion,Texto,,{3},{4},No,0,No,No,No,No,,E",
                0, 380, "ImportationMessage", 112, 4000));
            DefinitionStringTemplate.Add(string.Format("{0},{1},{2},Tipo Comprobante,Numero,D,{3},{4},No,0,No,No,No,No,,E",
                0, 420, "InvoiceType", 112, 50));
            DefinitionStringTemplate.Add(string.Format("{0},{1},{2},Fecha de Certificacion SAT,Fecha,,{3},{4},No,0,No,No,No,No,,E",
                0, 460, "CertificationDate", 112, 50));
            DefinitionStringTemplate.Add(string.Format("{0},{1},{2},Fecha de Cancelacion SAT,Fecha,,{3},{4},No,0,No,No,No,No,,E",
                0, 500, "CancellationDate", 112, 50));
            DefinitionStringTemplate.Add(string.Format("{0},{1},{2},RFC Emisor,Texto,,{3},{4},No,0,No,No,No,No,,E",
                0, 540, "RFCSender", 112, 50));
            DefinitionStringTemplate.Add(string.Format("{0},{1},{2},RFC Receptor,Texto,,{3},{4},No,0,No,No,No,No,,E",
                0, 580, "RFCReceiver", 112, 50));
            // Y advances by 40 per definition, from 20 to 580, while X stays 0, stacking the
            // fields in one column.
            foreach (var Definition in DefinitionStringTemplate)
            {
                CLS_Template_Fields iField = new CLS_Template_Fields();
                String[] TemplateArrFields = Definition.Split(',');
              
             
                TabIndex = TabIndex + TabIndexJumper;
                iField.Coord_X = Convert.ToInt32(TemplateArrFields[0]);
                iField.Coord_Y = Convert.ToInt32(TemplateArrFields[1]);
                iField.TabIndex = TabIndex;
                iField.FieldName = TemplateArrFields[2];
                iField.Description = TemplateArrFields[3];

                // A type name not listed here leaves FieldType unassigned; only NUMERO reads the
                // letter position, which the other types ignore.
                switch (TemplateArrFields[4])
                {
                    case "Texto":
                        iField.FieldType = "TEXTO";
                        break;
                    case "Clave":
                        iField.FieldType = "CLAVE";
                        break;
                    case "Numero":
                        iField.FieldType = "NUMERO";
                        iField.Letter = TemplateArrFields[5]!=null?TemplateArrFields[5]:"";
                        break;
                    case "Fecha":
                        iField.FieldType = "FECHA";
                        break;
                    case "Archivo":
                        iField.FieldType = "ARCHIVO";
                        break;
                    case "SINO":
                        iField.FieldType = "SINO";
                        break;
                }

                iField.Width = Convert.ToInt32(TemplateArrFields[6]);
                // A length or base field of "0" means not set, so the property keeps its default
                // instead of receiving 0.
                if (TemplateArrFields[7] != "0")
                {
                    iField.Length = Convert.ToInt32(TemplateArrFields[7]);
                }
                // Only the exact text "Si" turns a flag on; "No" or anything else yields false.
                iField.isMandatory = TemplateArrFields[8] == "Si" ? true : false;
                if (TemplateArrFields[9] != "0")
                {
                    iField.BaseField = Convert.ToInt32(TemplateArrFields[9]);
                }
                iField.Hide = TemplateArrFields[10] == "Si" ? true : false;
                iField.MultiLine = TemplateArrFields[11] == "Si" ? true : false;
                iField.Read_Only = TemplateArrFields[12] == "Si" ? true : false;
                iField.IsEmail = TemplateArrFields[13] == "Si" ? true : false;

                iField.DefaultValue = TemplateArrFields[14];
                // Section codes other than "E" or "D" leave SectionType at its default; every
                // definition here uses "E".
                if (TemplateArrFields[15] == "E")
                {
                    iField.SectionType = 'E';
                }
                if (TemplateArrFields[15] == "D")
                {
                    iField.SectionType = 'D';
                }

                // Set on every generated field regardless of its definition string.
                iField.ActualizaChecka = true;
                Fields.Add(iField);
            }
            return Fields;
        }

        #endregion
    }
}
