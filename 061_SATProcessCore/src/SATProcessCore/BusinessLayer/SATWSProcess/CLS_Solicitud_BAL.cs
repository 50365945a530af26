/*
 * Manages SAT download requests (CLS_SolicitudInfo): it describes their eBook book and template,
 * wraps the CLS_Solicitud_DAL queries, and runs the metadata workflow for a user request.
 * StartDescargaMetadatos creates or reloads the metadata requests for a user request and passes
 * them to VerificacionMetadatos. That method sends and verifies them through
 * ExecuteVerificacionMetadatos, which splits oversized ranges with ExecuteDividirSolicitudSAT,
 * then downloads and imports packages in Download_Metadatos. Every step writes its progress back
 * through Save, so a later run can resume from the stored status. StartConteoComprobantes and
 * DescargarMetadatos compare CFDI totals with the CLS_EnvioSolicitudUsuario limits to create
 * either one CFDI request or one per date range. The shared state is the DAL (which holds the live
 * connection string), the permission instance and the configuration that StartDescargaMetadatos
 * loads before verification reads it.
 */
using LORVAVEX.EVRERA;
using SATProcessCore.DataLayer.SATWSProcess;
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Threading;
using System.Text;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using SATProcessCore.EntityObjects.SATWSProcess;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.Common.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using System.Linq;
using SATProcessCore.BusinessLayer.Historics;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using SATProcessCore.BusinessLayer.Permissions;
using SATProcessCore.EntityObjects.Enums;
using System.Data.SqlClient;
using SATProcessCore.DataLayer;
using SATProcessCore.DataLayer.Permissions;
using SATProcessCore.BusinessLayer.Service;
using SATProcessCore.Global;
using SATProcessCore.BusinessLayer.Configuration.Service;
using SATProcessCore.EntityObjects.Configuration.Service;
using SATProcessCore.EntityObjects.AutomaticDownloadParams;
using static LORVAVEX.EVRERA.GLOBAL;
using SATProcessCore.EntityObjects.Permissions;
using Funciones = SATProcessCore.Global.Funciones;

namespace SATProcessCore.BusinessLayer.SATWSProcess
{
    /// <summary>
    /// Each instance works against one eBook database, chosen in the constructor. The
    /// ConnectionString property reads and writes the DAL's copy, while _ConnectionString keeps the
    /// constructor's value. SendAlert, SendAlertStopRequest and the download-record lookup use
    /// _ConnectionString, and the other helpers use the property.
    /// </summary>
    public class CLS_Solicitud_BAL
    {
        #region [=====Propiedades=====]
        /// <summary>
        /// Se ocupa para balidar la estructura de una plantilla de Excel
        /// </summary>
        public const string TemplateVersion = "1.0.1.4";

        /// <summary>
        /// Nombre del libro a utilizar y poder generar la cache de realación familiar.
        /// </summary>
        public const string BookName = "SATProcessRequest";

        /// <summary>
        /// Propiedades de la Solicitud
        /// </summary>
        private CLS_Solicitud_DAL SolicitudDAL = null;
        /// <summary>
        /// Project lookup taken from the factory's default source. getSolicitudMultiEmpresa and
        /// GetProjectInfo use it to turn a project id into that project's eBook connection string.
        /// The static getConneccion overloads build their own permission instance instead of using
        /// this one.
        /// </summary>
        private IPermissions permission = null;

        /// <summary>
        /// Created on first use in StartDescargaMetadatos.
        /// </summary>
        private CLS_Configuration_BAL ConfigurationBAL = null;
        /// <summary>
        /// Reloaded from file on every StartDescargaMetadatos call. ExecuteVerificacionMetadatos
        /// reads ExpirationHours from it when no download parameters are configured, and that
        /// method is only reached through StartDescargaMetadatos, which loads this first.
        /// </summary>
        private CLS_Configuration_Info ConfigurationInfo = null;

        /// <summary>
        /// Gets or sets ConnectionString atributo de propiedad de tipo string
        /// </summary>
        public string ConnectionString
        {
            // There is no backing field here; the value lives in the DAL. Every BAL helper in this
            // class built with ConnectionString therefore targets whatever database the DAL
            // currently points to.
            get { return SolicitudDAL.ConnectionString; }
            // Changing the connection here redirects the DAL and all later helpers, but it leaves
            // _ConnectionString untouched.
            set { SolicitudDAL.ConnectionString = value; }
        }

        /// <summary>
        /// Read only by Download_Metadatos, which hands it to CLS_EnvioSolicitudUsuario. It stays
        /// empty unless a caller sets it.
        /// </summary>
        public string ConnectionStringCentral { get => _ConnectionStringCentral; set => _ConnectionStringCentral = value; }
        /// <summary>
        /// Passed to CLS_AnalisisMetadatos during verification. Download_Metadatos and
        /// DescargarMetadatos ignore it and use the application base directory instead.
        /// </summary>
        public string ExecutionPath { get; set; }
        #endregion [=====Propiedades=====]

        /// <summary>
        /// Set once by the constructor, either to the argument or to the system connection string.
        /// The ConnectionString setter does not update it.
        /// </summary>
        private string _ConnectionString = "";
        private string _ConnectionStringCentral = "";

        /// <summary>
        /// Notifica el avance del proceso
        /// </summary>
        /// <param name="value">Valor del avance</param>
        public delegate void Progreso(double value);

        #region [=====Constructor=====]
        /// <summary>
        /// Initializes a new instance of the <see cref="CLS_Solicitud_BAL"/> class.
        /// </summary>
        public CLS_Solicitud_BAL(string ConnectionString = "")
        {
            // An omitted, empty or whitespace-only argument counts as absent, so the instance
            // falls back to the system connection string from the global configuration.
            if (!String.IsNullOrWhiteSpace(ConnectionString))
            {
                this._ConnectionString = ConnectionString;
            }
            else
            {
                this._ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString;
            }
            // The DAL must exist before anything touches the ConnectionString property, because
            // that property dereferences it.
            SolicitudDAL = new CLS_Solicitud_DAL(this._ConnectionString);
            // Uses the factory's default source data, unlike getConneccion(int), which asks
            // explicitly for the File source.
            permission = CLS_ProjectPermissionFactory_BAL.GetPermissionsInstance();
        }
        #endregion [=====Constructor=====]

        #region [=====Metodos Públicos=====]
        #region Book
        /// <summary>
        /// Regresa la estructura del libro y templates
        /// </summary>
        /// <param name="AssemblyName">Mandar ensamblado al cual se le extraerá las definiciones</param>
        /// <returns>Estructura completa del libro</returns>
        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            // The header table, book name and description all reuse BookName, and details live in
            // their own table. The template is stamped with TemplateVersion so a template built
            // from another version can be told apart. Any failure is rethrown as a plain Exception
            // that keeps only the message, prefixed with the method name.
            try
            {
                // Contenedor de datos del libro
                CLS_BookInfo BookInfo = new CLS_BookInfo();
                BookInfo.Name = BookName;
                BookInfo.Description = BookName;
                BookInfo.HeaderTableName = BookName;
                BookInfo.DetailTableName = "SATProcessRequestDET";
                BookInfo.Status = CLS_BookInfo.eStatus.Active;

                CLS_Template BookTemplate = new CLS_Template();
                BookTemplate.Version = TemplateVersion;
                BookTemplate.Description = BookName;
                // The field layout comes from GetTemplateFields, so adding a template field there
                // changes this book's structure too.
                BookTemplate.Fields = GetTemplateFields();

                return new CLS_BookStructure(AssemblyName, BookInfo, BookName, BookTemplate);
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("GetBookStructure: {0}", ex.Message));
            }
        }
        #endregion Book

        #region Template
        /// <summary>
        /// Regresa la estructura de los campos de la plantilla de Excel
        /// </summary>
        /// <returns>Colección de campos de un excel</returns>
        public CLS_Template_Field_Collection GetTemplateFields()
        {
            // Definimos la estructura de la Plantilla
            CLS_Template_Field_Collection TemplateFields = new CLS_Template_Field_Collection();
            // This first instance is replaced before use. Each field below gets a fresh
            // CLS_Template_Fields object before it is added, because reusing one object would put
            // the same reference into the collection repeatedly and later assignments would
            // overwrite earlier fields.
            CLS_Template_Fields COL_TEM = new CLS_Template_Fields();
            #region [=====Propiedades=====]

            COL_TEM = new CLS_Template_Fields();
            // Every field in this template uses section type 'E' and X coordinate 5, and the Y
            // coordinate grows as the fields stack downward. FieldType takes one of the strings
            // FECHA, TEXTO, NUMERO or SINO.
            COL_TEM.SectionType = char.Parse("E");
            COL_TEM.FieldType = "FECHA";
            COL_TEM.FieldName = "FechaSolicitud";
            COL_TEM.Description = "Fecha Solicitud";
            COL_TEM.Coord_X = 5;
            // The first three date fields are spaced 20 apart on Y (5, 25, 45), and their TabIndex
            // values rise by 4 (4, 8, 12).
            COL_TEM.Coord_Y = 5;
            COL_TEM.Width = 112;
            COL_TEM.TabIndex = 4;
            TemplateFields.Add(COL_TEM);

            COL_TEM = new CLS_Template_Fields();
            COL_TEM.SectionType = char.Parse("E");
            COL_TEM.FieldType = "FECHA";
            COL_TEM.FieldName = "FechaInicial";
            COL_TEM.Description = "Fecha Inicial";
            COL_TEM.Coord_X = 5;
            COL_TEM.Coord_Y = 25;
            COL_TEM.Width = 112;
            COL_TEM.TabIndex = 8;
            TemplateFields.Add(COL_TEM);

            COL_TEM = new CLS_Template_Fields();
            COL_TEM.SectionType = char.Parse("E");
            COL_TEM.FieldType = "FECHA";
            COL_TEM.FieldName = "FechaFinal";
            COL_TEM.Description = "Fecha Final";
            COL_TEM.Coord_X = 5;
            COL_TEM.Coord_Y = 45;
            COL_TEM.Width = 112;
            COL_TEM.TabIndex = 12;
            TemplateFields.Add(COL_TEM);

            COL_TEM = new CLS_Template_Fields();
            COL_TEM.SectionType = char.Parse("E");
            COL_TEM.FieldType = "TEXTO";
            COL_TEM.FieldName = "RFCSolicitante";
            COL_TEM.Description = "RFC Solicitante";
            COL_TEM.Coord_X = 5;
            COL_TEM.Coord_Y = 65;
            COL_TEM.Width = 112;
            COL_TEM.TabIndex = 16;
            TemplateFields.Add(COL_TEM);

            COL_TEM = new CLS_Template_Fields();
            COL_TEM.SectionType = char.Parse("E");
            COL_TEM.FieldType = "TEXTO";
            COL_TEM.FieldName = "RFCEmisor";
            COL_TEM.Description = "RFC Emisor";
            COL_TEM.Coord_X = 5;
            COL_TEM.Coord_Y = 85;
            COL_TEM.Width = 112;
            COL_TEM.TabIndex = 20;
            TemplateFields.Add(COL_TEM);

            COL_TEM = new CLS_Template_Fields();
            COL_TEM.SectionType = char.Parse("E");
            COL_TEM.FieldType = "TEXTO";
            COL_TEM.FieldName = "RFCReceptor";
            COL_TEM.Description = "RFC Receptor";
            COL_TEM.Coord_X = 5;
            COL_TEM.Coord_Y = 105;
            // RFCReceptor is the only field drawn wider, at 250 instead of 112.
            COL_TEM.Width = 250;
            COL_TEM.TabIndex = 24;
            TemplateFields.Add(COL_TEM);

            COL_TEM = new CLS_Template_Fields();
            COL_TEM.SectionType = char.Parse("E");
            COL_TEM.FieldType = "TEXTO";
            COL_TEM.FieldName = "TipoSolicitud";
            COL_TEM.Description = "Tipo de Solicitud";
            COL_TEM.Coord_X = 5;
            COL_TEM.Coord_Y = 125;
            COL_TEM.Width = 112;
            COL_TEM.TabIndex = 28;
            TemplateFields.Add(COL_TEM);

            COL_TEM = new CLS_Template_Fields();
            COL_TEM.SectionType = char.Parse("E");
            COL_TEM.FieldType = "TEXTO";
            COL_TEM.FieldName = "IdSolicitud";
            COL_TEM.Description = "Id Solicitud";
            COL_TEM.Coord_X = 5;
            COL_TEM.Coord_Y = 145;
            COL_TEM.Width = 112;
            COL_TEM.TabIndex = 32;
            TemplateFields.Add(COL_TEM);

            COL_TEM = new CLS_Template_Fields();
            COL_TEM.SectionType = char.Parse("E");
            COL_TEM.FieldType = "TEXTO";
            COL_TEM.FieldName = "CodEstatus";
            COL_TEM.Description = "Estatus";
            COL_TEM.Coord_X = 5;
            COL_TEM.Coord_Y = 165;
            COL_TEM.Width = 112;
            COL_TEM.TabIndex = 36;
            TemplateFields.Add(COL_TEM);

            COL_TEM = new CLS_Template_Fields();
            COL_TEM.SectionType = char.Parse("E");
            COL_TEM.FieldType = "TEXTO";
            COL_TEM.FieldName = "Mensaje";
            COL_TEM.Description = "Mensaje";
            COL_TEM.Coord_X = 5;
            COL_TEM.Coord_Y = 185;
            COL_TEM.Width = 112;
            COL_TEM.TabIndex = 40;
            // Mensaje is the only field with an explicit Length. Its 1000 matches the limit that
            // StringLimit applies to every message this class stores.
            COL_TEM.Length = 1000;
            TemplateFields.Add(COL_TEM);

            COL_TEM = new CLS_Template_Fields();
            COL_TEM.SectionType = char.Parse("E");
            COL_TEM.FieldType = "NUMERO";
            COL_TEM.FieldName = "EstatusAuditaNET";
            COL_TEM.Description = "Estatus AuditaNET";
            COL_TEM.Coord_X = 5;
            COL_TEM.Coord_Y = 215;
            COL_TEM.Width = 112;
            COL_TEM.TabIndex = 44;
            TemplateFields.Add(COL_TEM);

            COL_TEM = new CLS_Template_Fields();
            COL_TEM.SectionType = char.Parse("E");
            COL_TEM.FieldType = "NUMERO";
            COL_TEM.FieldName = "NumVerificaciones";
            COL_TEM.Description = "Número de Verificaciones";
            COL_TEM.Coord_X = 5;
            COL_TEM.Coord_Y = 235;
            COL_TEM.Width = 112;
            COL_TEM.TabIndex = 48;
            TemplateFields.Add(COL_TEM);

            COL_TEM = new CLS_Template_Fields();
            COL_TEM.SectionType = char.Parse("E");
            COL_TEM.FieldType = "SINO";
            COL_TEM.FieldName = "ImportClients";
            COL_TEM.Description = "Alta de Clientes";
            COL_TEM.Coord_X = 5;
            // From ImportClients onward the Y step changes from 20 to 21 (256, 277, 298 and so
            // on), and TabIndex rises by 2 or 4.
            COL_TEM.Coord_Y = 256;
            COL_TEM.Width = 112;
            COL_TEM.TabIndex = 52;
            TemplateFields.Add(COL_TEM);

            COL_TEM = new CLS_Template_Fields();
            COL_TEM.SectionType = char.Parse("E");
            COL_TEM.FieldType = "SINO";
            COL_TEM.FieldName = "ImportEmployes";
            COL_TEM.Description = "Alta de Trabajadores";
            COL_TEM.Coord_X = 5;
            COL_TEM.Coord_Y = 277;
            COL_TEM.Width = 112;
            COL_TEM.TabIndex = 54;
            TemplateFields.Add(COL_TEM);

            COL_TEM = new CLS_Template_Fields();
            COL_TEM.SectionType = char.Parse("E");
            COL_TEM.FieldType = "SINO";
            COL_TEM.FieldName = "ImportProducts";
            COL_TEM.Description = "Alta de Productos";
            COL_TEM.Coord_X = 5;
            COL_TEM.Coord_Y = 298;
            COL_TEM.Width = 112;
            COL_TEM.TabIndex = 56;
            TemplateFields.Add(COL_TEM);

            COL_TEM = new CLS_Template_Fields();
            COL_TEM.SectionType = char.Parse("E");
            COL_TEM.FieldType = "SINO";
            COL_TEM.FieldName = "ImportSuppliers";
            COL_TEM.Description = "Alta de Proovedores";
            COL_TEM.Coord_X = 5;
            COL_TEM.Coord_Y = 319;
            COL_TEM.Width = 112;
            COL_TEM.TabIndex = 60;
            TemplateFields.Add(COL_TEM);

            COL_TEM = new CLS_Template_Fields();
            COL_TEM.SectionType = char.Parse("E");
            COL_TEM.FieldType = "SINO";
            COL_TEM.FieldName = "ImportEmployesProduct";
            COL_TEM.Description = "Alta de Productos Trabajador";
            COL_TEM.Coord_X = 5;
            COL_TEM.Coord_Y = 340;
            COL_TEM.Width = 112;
            COL_TEM.TabIndex = 64;
            TemplateFields.Add(COL_TEM);

            COL_TEM = new CLS_Template_Fields();
            COL_TEM.SectionType = char.Parse("E");
            COL_TEM.FieldType = "SINO";
            COL_TEM.FieldName = "ImportSuplierProduct";
            COL_TEM.Description = "Alta de Productos Proovedor";
            COL_TEM.Coord_X = 5;
            COL_TEM.Coord_Y = 361;
            COL_TEM.Width = 112;
            COL_TEM.TabIndex = 68;
            TemplateFields.Add(COL_TEM);

            COL_TEM = new CLS_Template_Fields();
            COL_TEM.SectionType = char.Parse("E");
            COL_TEM.FieldType = "SINO";
            COL_TEM.FieldName = "Overwrite";
            // Overwrite and KeepFiles are SINO flags, like the six import switches above them.
            COL_TEM.Description = "Sobrescribir Comprobantes Existentes";
            COL_TEM.Coord_X = 5;
            COL_TEM.Coord_Y = 382;
            COL_TEM.Width = 112;
            COL_TEM.TabIndex = 72;
            TemplateFields.Add(COL_TEM);

            COL_TEM = new CLS_Template_Fields();
            COL_TEM.SectionType = char.Parse("E");
            COL_TEM.FieldType = "SINO";
            COL_TEM.FieldName = "KeepFiles";
            COL_TEM.Description = "Mantener XML Descargados";
            COL_TEM.Coord_X = 5;
            COL_TEM.Coord_Y = 403;
            COL_TEM.Width = 112;
            COL_TEM.TabIndex = 76;
            TemplateFields.Add(COL_TEM);

            COL_TEM = new CLS_Template_Fields();
            COL_TEM.SectionType = char.Parse("E");
            COL_TEM.FieldType = "NUMERO";
            COL_TEM.FieldName = "NumeroCFDIs";
            COL_TEM.Description = "Numero CFDIs";
            COL_TEM.Coord_X = 5;
            COL_TEM.Coord_Y = 424;
            COL_TEM.Width = 112;
            COL_TEM.TabIndex = 80;
            TemplateFields.Add(COL_TEM);

            COL_TEM = new CLS_Template_Fields();
            COL_TEM.SectionType = char.Parse("E");
            COL_TEM.FieldType = "NUMERO";
            COL_TEM.FieldName = "PrioridadEnCola";
            COL_TEM.Description = "Prioridad en Cola";
            COL_TEM.Coord_X = 5;
            // PrioridadEnCola sits at Y 464, a 40-unit gap after NumeroCFDIs at 424 instead of the
            // usual 21.
            COL_TEM.Coord_Y = 464;
            COL_TEM.Width = 112;
            COL_TEM.TabIndex = 84;
            TemplateFields.Add(COL_TEM);

            COL_TEM = new CLS_Template_Fields();
            COL_TEM.SectionType = char.Parse("E");
            COL_TEM.FieldType = "SINO";
            COL_TEM.FieldName = "VerReporte";
            COL_TEM.Description = "Ver Reporte";
            COL_TEM.Coord_X = 5;
            COL_TEM.Coord_Y = 485;
            COL_TEM.Width = 112;
            COL_TEM.TabIndex = 88;
            TemplateFields.Add(COL_TEM);

            COL_TEM = new CLS_Template_Fields();
            COL_TEM.SectionType = char.Parse("E");
            COL_TEM.FieldType = "TEXTO";
            // IdSolicitudUsuario links a SAT request to the user request it came from, and
            // BuildSolicitudSAT fills it with the user request's IdInterno.
            COL_TEM.FieldName = "IdSolicitudUsuario";
            COL_TEM.Description = "IdSolicitudUsuario";
            COL_TEM.Coord_X = 5;
            COL_TEM.Coord_Y = 510;
            COL_TEM.Width = 112;
            COL_TEM.TabIndex = 95;
            TemplateFields.Add(COL_TEM);

            COL_TEM = new CLS_Template_Fields();
            COL_TEM.SectionType = char.Parse("E");
            COL_TEM.FieldType = "TEXTO";
            // Padre stores the IdSolicitud of the request this one was split from, as
            // ExecuteDividirSolicitudSAT sets it. Top-level requests store an empty string.
            COL_TEM.FieldName = "Padre";
            COL_TEM.Description = "Padre";
            COL_TEM.Coord_X = 5;
            COL_TEM.Coord_Y = 540;
            COL_TEM.Width = 112;
            COL_TEM.TabIndex = 105;
            TemplateFields.Add(COL_TEM);

            COL_TEM = new CLS_Template_Fields();
            COL_TEM.SectionType = char.Parse("E");
            COL_TEM.FieldType = "NUMERO";
            COL_TEM.FieldName = "NivelDivision";
            COL_TEM.Description = "NivelDivision";
            COL_TEM.Coord_X = 5;
            COL_TEM.Coord_Y = 570;
            COL_TEM.Width = 112;
            COL_TEM.TabIndex = 115;
            TemplateFields.Add(COL_TEM);

            COL_TEM = new CLS_Template_Fields();
            COL_TEM.SectionType = char.Parse("E");
            COL_TEM.FieldType = "SINO";
            COL_TEM.FieldName = "ByWebScraping";
            COL_TEM.Description = "Descargado por Web Scraping";
            COL_TEM.Coord_X = 5;
            COL_TEM.Coord_Y = 600;
            COL_TEM.Width = 112;
            COL_TEM.TabIndex = 115;
            TemplateFields.Add(COL_TEM);

            COL_TEM = new CLS_Template_Fields();
            COL_TEM.SectionType = char.Parse("E");
            COL_TEM.FieldType = "SINO";
            COL_TEM.FieldName = "SplitByMetadata";
            COL_TEM.Description = "Dividido mediante metadatos";
            COL_TEM.Coord_X = 5;
            COL_TEM.Coord_Y = 630;
            COL_TEM.Width = 112;
            COL_TEM.TabIndex = 125;
            TemplateFields.Add(COL_TEM);
            #endregion [=====Propiedades=====]
            // The collection holds 28 header fields in the order they were added.
            return TemplateFields;
        }
        #endregion Template
        #endregion [=====Metodos Públicos=====]

        #region [=====Save=====]

        /// <summary>
        /// Guarda la Solicitud, reintentando mientras ocurran tiempos de espera
        /// </summary>
        /// <param name="SolicitudInfo">objeto de tipo CLS_SolicitudInfo</param>
        public int Save(CLS_SolicitudInfo SolicitudInfo)
        {
            // Timeouts wait 5 seconds and retry with no limit, so the caller blocks until the
            // save succeeds. Any other error is passed on to the caller.
            while (true)
            {
                try
                {
                    // A null request is ignored and returns 0 without touching the database. An Id
                    // of 0 marks a new row, so Insert runs and its result becomes the returned id.
                    // Otherwise the existing Id is returned when Update changed at least one row,
                    // and 0 when it changed none. Callers that store the result back into Id would
                    // then hold 0, and their next Save would insert.
                    if (SolicitudInfo == null) return 0;
                    if (SolicitudInfo.Id == 0) return SolicitudDAL.Insert(SolicitudInfo);
                    return SolicitudDAL.Update(SolicitudInfo) > 0 ? SolicitudInfo.Id : 0;
                }
                catch (Exception error)
                {
                    // Timeouts are recognised by the error message text, through the DAL's SQL
                    // helper.
                    if (SolicitudDAL.SQLFunctions.IsATimeOut(error.Message))
                    {
                        Thread.Sleep(5000);
                    }
                    else
                    {
                        throw;
                    }
                }
            }
        }

        public DataTable getEstatus(int anio, int numbermonth, string builderconnection)
        {
            try
            {
                // Builds a whole-month window with both bounds at 00:00, from day 1 to the month's
                // last day; for example, February of a leap year gives days 1 to 29. An invalid
                // month or year throws and is rewrapped with the method prefix.
                DateTime fechamenos = new DateTime(anio, numbermonth, 1);
                DateTime fechamas = new DateTime(anio, numbermonth, DateTime.DaysInMonth(anio, numbermonth));
                return SolicitudDAL.getEstatus(fechamenos, fechamas, builderconnection);
            }
            catch (Exception ex)
            {
                throw new Exception("getEstatus:" + ex.Message);
            }
        }
        public DataTable getEstatusbyFechas(DateTime fechainicial, DateTime fechafinal, string builderconnection)
        {
            try
            {
                // Convert.ToDateTime returns a DateTime argument unchanged, so the bounds reach
                // the DAL exactly as given.
                DateTime fechamenos = Convert.ToDateTime(fechainicial);
                DateTime fechamas = Convert.ToDateTime(fechafinal);
                return SolicitudDAL.getEstatusbyfechas(fechamenos, fechamas, builderconnection);
            }
            catch (Exception ex)
            {
                throw new Exception("getEstatusbyFechas:" + ex.Message);
            }
        }
        public List<CLS_SolicitudInfo> getSolicitudMultiEmpresa(int anio, int numbermonth, int projectID)
        {
            try
            {
                string coneccionstring = string.Empty;
                // The DAL query runs against the project's own eBook database, resolved through
                // the permission instance, not against this instance's connection.
                EntityObjects.Permissions.Project Projectbyid = permission.GetProjectById(projectID);
                coneccionstring = Projectbyid.EbookConnectionString;
                return SolicitudDAL.getSolicitudMultiEmpresa(anio, numbermonth, coneccionstring);
            }
            catch (Exception e)
            {
                throw new Exception("getSolicitudMultiEmpresa:" + e.Message);
            }
        }
        public string GetProjectInfo(int id)
        {
            try
            {
                CLS_CompaniaInfo CompanyInfo;
                // The company row is read from the project's database, not from this instance's.
                string coneccion = permission.GetProjectById(id).EbookConnectionString;
                CLS_CompaniaBAL CompaniaBAL = new CLS_CompaniaBAL()
                {
                    ConnectionString = coneccion
                };
                CompanyInfo = CompaniaBAL.GetCompaniaInfo();
                // No company row yields an empty string. Otherwise RazonSocial is preferred, and
                // NombreComercial is returned whenever RazonSocial is null or empty, even if it is
                // empty too.
                if (CompanyInfo == null)
                    return string.Empty;
                if (!String.IsNullOrEmpty(CompanyInfo.RazonSocial))
                    return CompanyInfo.RazonSocial;
                else
                    return CompanyInfo.NombreComercial;
            }
            catch(Exception ex)
            {
                throw new Exception("GetProjectInfo: " + ex.Message);
            }
        }
        public List<CLS_SolicitudInfo> getSolicitudMultiEmpresabyID(string idGenerico, int projectID)
        {
            try
            {
                // The connection comes from the static getConneccion(int), so the project is
                // resolved through the File source rather than the instance's permission object.
                return SolicitudDAL.getSolicitudMultiEmpresabyID(idGenerico, getConneccion(projectID));
            }
            catch (Exception e)
            {
                throw new Exception("getSolicitudMultiEmpresabyID:" + e.Message);
            }
        }
        public List<CLS_SolicitudInfo> getSolicitudUsuario(string idGenerico)
        {
            try
            {
                return SolicitudDAL.getSolicitudUsuario(idGenerico);
            }
            catch (Exception e)
            {
                throw new Exception("getSolicitudUsuario:" + e.Message);
            }
        }
        public CLS_SolicitudInfo getSolicitudInfobyID(string idGenerico)
        {
            try
            {
                return SolicitudDAL.getSolicitudInfobyID(idGenerico);
            }
            catch (Exception e)
            {
                throw new Exception("getSolicitudInfobyID:" + e.Message);
            }
        }
        public List<CLS_SolicitudInfo> GetSolicitudInfoByIdInterno(string IdSolicitudUsuario)
        {
            // Unlike its neighbours, this lookup has no wrapper, so DAL exceptions reach the
            // caller unchanged.
            return SolicitudDAL.GetSolicitudInfoByIdInterno(IdSolicitudUsuario);
        }
        public CLS_SolicitudInfo getSolicitudInfobyIDandProject(string idGenerico, int IdProject)
        {
            try
            {
                // Looks the request up in the given project's database, which is resolved through
                // the File source.
                return SolicitudDAL.getSolicitudInfobyIDandProject(idGenerico, getConneccion(IdProject));
            }
            catch (Exception e)
            {
                throw new Exception("getSolicitudInfobyIDandProject:" + e.Message);
            }
        }

        /// <summary>
        /// Si solo se envia el Id del Project, se define el parametro Source data como Archivo por defecto
        /// </summary>
        /// <param name="projectID"></param>
        /// <returns></returns>
        public static string getConneccion(int projectID)
        {
            // The File source is the default whenever only a project id is given.
            return getConneccion(projectID, CLS_ProjectPermissionFactory_BAL.eSourceData.File);
        }
        public static string getConneccion(int projectID, CLS_ProjectPermissionFactory_BAL.eSourceData sourceData)
        {
            // A new permission instance is created for every call, for the requested source, and
            // only the project's EbookConnectionString is used.
            EntityObjects.Permissions.Project Projectbyid = CLS_ProjectPermissionFactory_BAL.GetPermissionsInstance(sourceData).GetProjectById(projectID);
            return Projectbyid.EbookConnectionString;
        }
        public DataTable VerificarAuditaNet(DataTable dt)
        {
            return dt;
        }
        public int verificarauditaNET(int projectID)
        {
            return SolicitudDAL.verificarAuditaNet(projectID);
        }

        #endregion Save

        /// <summary>
        /// Obtiene la solicitud por si ID
        /// </summary>
        /// <param name="Id">Id de la solicitud</param>
        /// <returns>Solicitud</returns>
        public CLS_SolicitudInfo GetEntityObject(long Id)
        {
            try
            {
                // This lookup and the other GetEntityObject overloads rethrow with the prefix
                // "GetEntityObject:" and keep only the message.
                return SolicitudDAL.GetEntityObject(Id);
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("GetEntityObject: {0}", ex.Message));
            }
        }
        public CLS_SolicitudInfo GetEntityObjectId(string IdSolicitud)
        {
            try
            {
                return SolicitudDAL.GetEntityObjectId(IdSolicitud);
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("GetEntityObject: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Obtiene la solicitud por num_doc
        /// </summary>
        /// <param name="num_doc">Id Solicitud</param>
        /// <returns>Solicitud</returns>
        public CLS_SolicitudInfo GetEntityObject(int num_doc, string _ConnectionStr)
        {
            try
            {
                // This overload queries the connection string passed in, not the DAL's current
                // one.
                return SolicitudDAL.GetEntityObject(num_doc, _ConnectionStr);
            }
            catch(Exception ex)
            {
                throw new Exception(String.Format("GetEntityObject: {0}", ex.Message));
            }
        }
        public CLS_SolicitudInfo GetEntityObject(DataRow Row)
        {
            try
            {
                // Maps an already loaded row through the DAL, without a database round trip of its
                // own.
                return SolicitudDAL.GetEntityObject(Row);
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("GetEntityObject: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Regresa Lista de Solicitudes por Estatus
        /// </summary>
        /// <param name="Estatus">Estatus de la Solicitud</param>
        /// <returns>Lista de solicitudes</returns>
        public List<CLS_SolicitudInfo> GetEntityObjectByEstatus(int[] Estatus)
        {
            try
            {
                // The by-status, by-status-02 and by-range lookups also reuse the
                // "GetEntityObject:" prefix in their error text.
                return SolicitudDAL.GetEntityObjectByEstatus(Estatus);
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("GetEntityObject: {0}", ex.Message));
            }
        }
        public List<CLS_SolicitudInfo02> GetEntityObjectByEstatus02(int[] Estatus)
        {
            try
            {
                return SolicitudDAL.GetEntityObjectByEstatus02(Estatus);
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("GetEntityObject: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Regresa lista de solicitudes que se puden subir a la cola
        /// </summary>
        /// <returns></returns>
        public List<CLS_SolicitudInfo> GetEntityObjectByRank(DateTime FechaInicial, DateTime FechaFinal)
        {
            try
            {
                // Returns the requests whose dates fall in the given range, as the DAL filters
                // them; the summary describes these as the requests that can go to the queue.
                return SolicitudDAL.GetEntityObjectByRank(FechaInicial, FechaFinal);
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("GetEntityObject: {0}", ex.Message));
            }
        }
        /// <summary>
        /// ingresa la solicitud en la cola de prioridades
        /// </summary>
        /// <param name="_SolicitudInfo">entidad de la solicitud</param>
        /// <returns>numero de prioridades</returns>
        public int SetPriority(CLS_SolicitudInfo _SolicitudInfo)
        {
            try
            {
                // Returns whatever count the DAL reports after queueing the request.
                return SolicitudDAL.SetPriority(_SolicitudInfo);
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("SetPriority: {0}", ex.Message));
            }
        }
        /// <summary>
        /// remueve la prioridad en la cola de prioridaes
        /// </summary>
        /// <param name="Num_Doc"></param>
        public void RemovePriority(int Num_Doc)
        {
            try
            {
                // Removes the queue entry for the given document number. Errors are rewrapped with
                // the "SetPriority" prefix.
                SolicitudDAL.RemovePriority(Num_Doc);
                return;
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("SetPriority: {0}", ex.Message));
            }
        }
        

        /// <summary>
        /// Verifica si la solicitud ya existe en ambiente de satelite
        /// </summary>
        /// <param name="WSSolicitudInfo">función que devuelve si ya existe</param>
        /// <returns></returns>
        public int SolicitudExist(CLS_SolicitudInfo WSSolicitudInfo)
        {
            // Returns the DAL's result for whether this request already exists; the summary places
            // the check in the satellite environment.
            return SolicitudDAL.SolicitudExist(WSSolicitudInfo);
        }

        public List<CLS_SolicitudInfo> GetSolicitudInfo()
        {
            return SolicitudDAL.GetSolicitudInfo();
        }

        public List<CLS_SolicitudInfo> GetSolicitudes()
        {
            return SolicitudDAL.GetSolicitudes();
        }

        public List<CLS_SolicitudInfo> GetSolicitudesSinIdSolicitud()
        {
            return SolicitudDAL.GetSolicitudesSinIdSolicitud();
        }

        public void UpdateStatusToFinished()
        {
            SolicitudDAL.UpdateStatusToFinished();
        }

        public List<CLS_SolicitudInfo> GetSolicitudesByEstatusProcesando(string IdInterno)
        {
            return SolicitudDAL.GetSolicitudesByEstatusProcesando(IdInterno);
        }

        public List<CLS_SolicitudInfo> GetSolicitudesByProject(int ProjectId, string ConnectionString)
        {
            return SolicitudDAL.GetSolicitudesByProject(ProjectId, ConnectionString);
        }

        public List<CLS_SolicitudInfo> GetSolicitudesSATByIdInterno(string IdInterno)
        {
            return SolicitudDAL.GetSolicitudesSATByIdInterno(IdInterno);
        }

        public List<CLS_SolicitudInfo> GetCantidadSolicitudes(string idSolicitudUsuario)
        {
            // Delegates to the DAL's GetCantidadIntentos and returns its list as is.
            return SolicitudDAL.GetCantidadIntentos(idSolicitudUsuario);
        }

        public int GetSolicitudesNoFinalizadas(string idSolicitudUsuario)
        {
            return SolicitudDAL.GetSolicitudesNoFinalizadas(idSolicitudUsuario);
        }

        public List<CLS_SolicitudInfo> GetSolicitudSATByIdUsuario(int IdProject, string ConnectionString)
        {
            return SolicitudDAL.GetSolicitudSATByIdUsuario(IdProject, ConnectionString);
        }

        /// <summary>
        /// Inicia el proceso de Descarga de Meta datos para la Solicitud del usuario elegida.
        /// </summary>
        /// <param name="SolicitudUsuario">Solicitud del usuario</param>
        /// <returns></returns>
        public int StartDescargaMetadatos(CLS_SolicitudUsuario_Info SolicitudUsuario, Progreso progreso = null)
        {
            try
            {
                // Configuration is reloaded from file on every call, so an edited ExpirationHours
                // takes effect on the next run. It must be loaded before verification, which reads
                // it when no download parameters exist.
                if (ConfigurationBAL == null) ConfigurationBAL = new CLS_Configuration_BAL();
                ConfigurationInfo = ConfigurationBAL.LoadFromFile();

                // This helper works on a status file keyed by the user request's IdInterno. The
                // method uses it to restore per-request flags when resuming, then drops and
                // rewrites the file at the end.
                MetadataStatus metadataStatus = new MetadataStatus();
                // All log lines for this flow go to a log named DescargarMetadatos_ plus the
                // project id, so each project gets its own log.
                Funciones.Log("==================================DESCARGANDO METADATOS=============================", (string.Format("DescargarMetadatos_{0}", SolicitudUsuario.IdProject)));
                Funciones.Log(string.Format("Solicitud: {0} | ProjectId: {1} | Tipo: {2}", SolicitudUsuario.Id, SolicitudUsuario.IdProject, SolicitudUsuario.TipoSolicitud), (string.Format("DescargarMetadatos_{0}", SolicitudUsuario.IdProject)));
                List<CLS_SolicitudInfo> SolicitudesSATMetadatos = new List<CLS_SolicitudInfo>();

                // The company comes from this instance's database, and its Rfc becomes the
                // requester RFC on any new request. With no company row the method throws before
                // creating any request.
                CLS_CompaniaBAL CompaniaBAL = new CLS_CompaniaBAL()
                {
                    ConnectionString = ConnectionString
                };
                CLS_CompaniaInfo CompaniaInfo = CompaniaBAL.GetCompaniaInfo();
                if (CompaniaInfo == null) throw new Exception("No se encontraron datos de la Compania");

                // Existing metadata requests for this IdInterno choose the path. With none, a
                // single Metadatos request spanning the user request's whole date range is built,
                // inserted and verified. With some, they are resumed.
                List<CLS_SolicitudInfo> metadataSolicitudes = GetSolicitudInfoByIdInterno(SolicitudUsuario.IdInterno);
                if (metadataSolicitudes == null || metadataSolicitudes.Count <= 0)
                {
                    //Construyendo solicitud tipo Metadatos
                    CLS_SolicitudInfo SolicitudSATMetadatos = new CLS_SolicitudInfo();
                    SolicitudSATMetadatos = BuildSolicitudSAT(SolicitudUsuario, CompaniaInfo.Rfc, "Metadatos");
                    // ProjectId must be set before verification, because the retry-cap branch
                    // indexes the monitored projects by it.
                    SolicitudSATMetadatos.ProjectId = SolicitudUsuario.IdProject;
                    // Storing the id returned by the insert makes every later Save of this object
                    // an update instead of a second insert.
                    SolicitudSATMetadatos.Id = Save(SolicitudSATMetadatos);
                    SolicitudesSATMetadatos.Add(SolicitudSATMetadatos);
                    VerificacionMetadatos(SolicitudesSATMetadatos, CompaniaInfo.Rfc, SolicitudUsuario, progreso);

                }
                else
                {
                    // Verification runs once after this loop, over the whole list.
                    foreach (CLS_SolicitudInfo SolicitudSATMetadatos in metadataSolicitudes)
                    {
                        // Reloaded requests get the project id of the user request being
                        // processed.
                        SolicitudSATMetadatos.ProjectId = SolicitudUsuario.IdProject;
                        // A Finalizado request is marked Processed so the status file written at
                        // the end reflects it.
                        if (SolicitudSATMetadatos.EstatusAuditaNET == SolicitudSAT.Status.Finalizado)
                            SolicitudSATMetadatos.Processed = true;
                        SolicitudesSATMetadatos.Add(SolicitudSATMetadatos);
                    }

                    // If every reloaded request is already Finalizado, verification and download
                    // are skipped and only the status file is rewritten. Otherwise the saved flags
                    // (Sent, Verified, Downloaded, Imported and so on) are restored first, so
                    // completed steps are not repeated; for example, a restored Verified flag lets
                    // Download_Metadatos pick the request up directly.
                    if (SolicitudesSATMetadatos.Exists(x => x.EstatusAuditaNET != SolicitudSAT.Status.Finalizado))
                    {
                        if (metadataStatus.ExistFile(SolicitudUsuario.IdInterno))
                            metadataStatus.RestoreStatus(SolicitudUsuario.IdInterno, SolicitudesSATMetadatos);

                        VerificacionMetadatos(SolicitudesSATMetadatos, CompaniaInfo.Rfc, SolicitudUsuario, progreso);
                    }
                }
                // The old status file is removed and then rewritten from the in-memory list, so
                // after a run that gets this far the file holds this run's final flags.
                if (metadataStatus.ExistFile(SolicitudUsuario.IdInterno))
                    metadataStatus.DropFile(SolicitudUsuario.IdInterno);

                foreach (CLS_SolicitudInfo solicitudSAT in SolicitudesSATMetadatos)
                {
                    // Each request's flags and CFDI total are written under its SAT IdSolicitud.
                    // These are the values RestoreStatus brings back on the next run.
                    MetadataStatus ms = new MetadataStatus
                    {
                        IDRequest = solicitudSAT.IdSolicitud,
                        Total = solicitudSAT.NumeroCFDIs,
                        Sent = solicitudSAT.Sent,
                        Verified = solicitudSAT.Verified,
                        Downloaded = solicitudSAT.Downloaded,
                        Imported = solicitudSAT.Imported,
                        Processed = solicitudSAT.Processed,
                        IsValid = solicitudSAT.IsValid
                    };
                    metadataStatus.WriteStatus(solicitudSAT, ms);
                }
                // Sums NumeroCFDIs over the list as it stands after verification. The list is
                // shared by reference, so requests added during division or correction are
                // included.
                return SolicitudesSATMetadatos.Sum(x => x.NumeroCFDIs);
            }
            catch (Exception ex)
            {
                // Any failure is logged to the project's log and rethrown with the method prefix.
                // The status file is then left as it was, because the rewrite above is skipped.
                Funciones.Log("ERROR: " + ex.Message, (string.Format("DescargarMetadatos_{0}", SolicitudUsuario.IdProject)));
                throw new Exception("DescargarMetadatos: " + ex.Message);
            }
        }
        /// <summary>
        /// Wraps one request in a new one-item list for the list overload. Children created by
        /// dividing that request therefore go into this temporary list and not into the caller's.
        /// </summary>
        private void ExecuteVerificacionMetadatos(CLS_SolicitudInfo SolicitudInfo, string RFC)
        {
            //Lista de Solicitudes a generar.
            List<CLS_SolicitudInfo> ListSolicitudInfo = new List<CLS_SolicitudInfo>();
            ListSolicitudInfo.Add(SolicitudInfo);
            ExecuteVerificacionMetadatos(ListSolicitudInfo, RFC);
        }
        
        private void ExecuteVerificacionMetadatos(List<CLS_SolicitudInfo> ListSolicitudInfo, string RFC)
        {
            try
            {
                // When download parameters exist, their LimiteSolicitud is the expiry in hours.
                // Otherwise ConfigurationInfo.ExpirationHours is used.
                IAutomaticDownloadParamsInfo _Params = CLS_ServiceSettings.DownloadParameters;
                // The verification BAL and the analysis object both get this instance's
                // connection, through the constructor and again through the property.
                CLS_Verificacion_BAL _VerificacionBAL = new CLS_Verificacion_BAL(ConnectionString);
                _VerificacionBAL.ConnectionString = ConnectionString;
                CLS_AnalisisMetadatos _Analisis = new CLS_AnalisisMetadatos(ConnectionString);
                _Analisis.ConnectionString = ConnectionString;
                _Analisis.ExecutionPath = ExecutionPath;

                //Clonar Lista
                List<CLS_SolicitudInfo> ListSAT = new List<CLS_SolicitudInfo>();
                // ListSAT holds the same objects in a separate list. Division adds to and removes
                // from ListSolicitudInfo during the loop, and changing the list that a foreach
                // enumerates throws InvalidOperationException. ListSAT.Contains later also tells
                // the requests passed in apart from children created here.
                ListSolicitudInfo.ForEach(x => ListSAT.Add(x));
                
                //Iterar para hacer las solicitudes
                foreach (CLS_SolicitudInfo iSolicitud in ListSAT)
                {
                    try
                    {
                        //Extrae Informacion de la Verificacion que tenga el idSolicitud
                        CLS_VerificacionInfo VerificacionInfo = _VerificacionBAL.GetVerificacionbyIdSolicitudSAT(iSolicitud.IdSolicitud);
                        if (VerificacionInfo == null)
                            VerificacionInfo = new CLS_VerificacionInfo();

                        //Si la solicitud ya fue terminada (Metadatos ya Importados) aseguramos el status y continuamos
                        if (iSolicitud.EstatusAuditaNET == SolicitudSAT.Status.Terminada)
                        {
                            iSolicitud.Sent = true;
                            iSolicitud.Verified = true;
                            continue;
                        }
                        //Si la solicitud ya llego a su punto limite es detriada y manda una alerta
                        if (iSolicitud.NumVerificaciones >= Properties.Settings.Default.MaxIntentsMetadata)
                        {
                            //Actualizar Solicitud Satelite
                            iSolicitud.EstatusAuditaNET = SolicitudSAT.Status.Detenido;
                            iSolicitud.Mensaje = "Solicitud Detenida por maximo de reintentos";
                            Save(iSolicitud);

                            //Actualizar el estatus de la solicitud en ambos ambientes (usuario y multiempresa)
                            ProjectSettings _Project = CLS_ServiceSettings.ProjectsMonitored[iSolicitud.ProjectId];
                            // ProjectsMonitored is indexed by the request's ProjectId, and the
                            // central copy of the user request is found by IdSolicitudUsuario.
                            CLS_SolicitudUsuario_BAL _SolicitudUsuarioGeneralBAL = _Project.CentralSolicitudUsuario_BAL;
                            CLS_SolicitudUsuario_Info _SolicitudUsuarioGeneralInfo = _SolicitudUsuarioGeneralBAL.getSolicitudUsuarioInfobyId(iSolicitud.IdSolicitudUsuario);
                            _SolicitudUsuarioGeneralInfo.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Detenido;
                            _SolicitudUsuarioGeneralBAL.Save(_SolicitudUsuarioGeneralInfo);

                            CLS_SolicitudUsuario_BAL _SolicitudUsuarioUsuarioBAL = _Project.ProjectSolicitudUsuario_BAL;
                            CLS_SolicitudUsuario_Info _SolicitudUsuarioUsuarioInfo = _SolicitudUsuarioUsuarioBAL.getSolicitudUsuarioInfobyId(iSolicitud.IdSolicitudUsuario);
                            _SolicitudUsuarioUsuarioInfo.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Detenido;
                            _SolicitudUsuarioUsuarioBAL.Save(_SolicitudUsuarioUsuarioInfo);
                            // The project copy is saved synchronously and then passed to
                            // SaveSolicitudUsuarioAsync as well.
                            _SolicitudUsuarioUsuarioBAL.SaveSolicitudUsuarioAsync(_SolicitudUsuarioUsuarioInfo);
                            SendAlert(iSolicitud);
                            continue;
                        }
                        //Envia la solicitud, por primera vez.
                        if (string.IsNullOrWhiteSpace(iSolicitud.CodEstatus))
                            _Analisis.ExecEnviarSolicitud(iSolicitud);

                        // Codes 300 through 305 abort this request. The exception reaches the
                        // per-request catch below, which marks it Detenido, saves it and rethrows,
                        // and that ends the rest of the batch. A null Mensaje becomes an empty
                        // message.
                        if (iSolicitud.CodEstatus == "300" ||
                            iSolicitud.CodEstatus == "301" ||
                            iSolicitud.CodEstatus == "302" ||
                            iSolicitud.CodEstatus == "303" ||
                            iSolicitud.CodEstatus == "304" ||
                            iSolicitud.CodEstatus == "305") throw new Exception(iSolicitud.Mensaje ?? "");

                        iSolicitud.Sent = true;
                        if (!iSolicitud.Sent)
                            continue;
                        // This loop ends on Terminada or Rechazada, on expiry, on Detenido, or
                        // when NumVerificaciones reaches the retry cap. Between attempts it waits
                        // before verifying again.
                        while (VerificacionInfo.EstatusAuditaNET != SolicitudSAT.Status.Terminada &&
                               VerificacionInfo.EstatusAuditaNET != SolicitudSAT.Status.Rechazada)
                        {
                            try
                            {
                                // Expiry is measured from FechaSolicitud. For example, with a
                                // limit of 72 and a request made 73 hours ago, it becomes Vencida
                                // with CodEstatus "1008" and the loop ends without verifying. Only
                                // the request's status changes, not VerificacionInfo's.
                                if ((DateTime.Now - iSolicitud.FechaSolicitud).TotalHours > (_Params != null ? _Params.LimiteSolicitud: ConfigurationInfo.ExpirationHours))
                                {
                                    iSolicitud.EstatusAuditaNET = SolicitudSAT.Status.Vencida;
                                    iSolicitud.CodEstatus = "1008";
                                    iSolicitud.Mensaje = "La solicitud se ha vencido";
                                    break;
                                }
                                //Realizar la Verificacion
                                VerificacionInfo = _Analisis.ExecVerificarSolicitud(iSolicitud);
                                //Guarda los resultados de la verificacion
                                _VerificacionBAL.SaveVerificacionInfo(VerificacionInfo);
                                //Actualiza la cantidad de CFDIs de la solicitud
                                iSolicitud.NumeroCFDIs = VerificacionInfo.NumeroCFDIs;
                                //Aumenta numero de intentos
                                iSolicitud.NumVerificaciones++;
                                //Guarda Solicitud
                                Save(iSolicitud);
                                //Salir en caso de estatus detenido
                                if (iSolicitud.EstatusAuditaNET == SolicitudSAT.Status.Detenido)
                                    break;
                            }
                            catch (Exception ex)
                            {
                                //Continuar Misma Verificacion y aumentar el numero de intentos
                                VerificacionInfo.Mensaje = LORVAVEX.EVRERA.Funciones.StringLimit(ex.Message, 1000, "...");
                                iSolicitud.NumVerificaciones++;
                            }
                            // The cap is checked after every attempt, whether it succeeded or
                            // failed. For example, with a cap of 10 and a count starting at 0, at
                            // most 10 verifications run before the loop ends.
                            if (iSolicitud.NumVerificaciones >= Properties.Settings.Default.MaxIntentsMetadata)
                                break;
                            // Two verifications per hour, as the alert for the retry cap assumes.
                            if (VerificacionInfo.EstatusAuditaNET != SolicitudSAT.Status.Terminada &&
                                VerificacionInfo.EstatusAuditaNET != SolicitudSAT.Status.Rechazada)
                                Thread.Sleep(TimeSpan.FromMinutes(30));
                        }
                        // Only Terminada or Rechazada marks the request Verified. Expired, capped
                        // or stopped requests stay unverified, and Download_Metadatos skips them.
                        if (VerificacionInfo.EstatusAuditaNET == SolicitudSAT.Status.Terminada ||
                            VerificacionInfo.EstatusAuditaNET == SolicitudSAT.Status.Rechazada)
                        {
                            iSolicitud.Verified = true;
                        }

                        //Guarda Solicitud
                        Save(iSolicitud);

                        //Revisa si la solicitud fue vencida, cuenta con mas de 200,000 comprobantes o recibio un 5003 de respuesta del webservice de forma que no tenga mensaje
                        if (iSolicitud.EstatusAuditaNET == SolicitudSAT.Status.Vencida ||
                            VerificacionInfo.CodEstatus == "5003" ||
                            VerificacionInfo.NumeroCFDIs > CLS_EnvioSolicitudUsuario._LimiteCFDIsMetadatos ||
                            string.IsNullOrWhiteSpace(VerificacionInfo.Mensaje))
                        {
                            // The dividing helper appends child requests for the split ranges to
                            // ListSolicitudInfo and removes this request from it. This request is
                            // then closed as Finalizado and Processed, with IsValid false, so it
                            // is not counted as a valid result. It gets the message "Solicitud
                            // Dividida" only if it has no message yet.
                            ExecuteDividirSolicitudSAT(iSolicitud, ListSolicitudInfo, RFC);

                            //Finaliza la solicitud
                            iSolicitud.EstatusAuditaNET = SolicitudSAT.Status.Finalizado;
                            iSolicitud.Mensaje = string.IsNullOrWhiteSpace(iSolicitud.Mensaje) ? "Solicitud Dividida" : iSolicitud.Mensaje;
                            iSolicitud.Processed = true;
                            iSolicitud.IsValid = false;
                            Save(iSolicitud);

                            //Se guardan las Solicitudes y se verifican las nuevas que aun no se han enviado
                            foreach (CLS_SolicitudInfo iSolicitudInfo in ListSolicitudInfo)
                            {
                                try
                                {
                                    iSolicitudInfo.Id = Save(iSolicitudInfo);
                                    if (!ListSAT.Contains(iSolicitudInfo) && !iSolicitudInfo.Sent)
                                        ExecuteVerificacionMetadatos(iSolicitudInfo, RFC);
                                }
                                catch (Exception ex)
                                {
                                    // A failure on one child is recorded on that child and saved,
                                    // and the loop continues with the next one.
                                    iSolicitudInfo.Mensaje = LORVAVEX.EVRERA.Funciones.StringLimit(ex.Message, 1000, "...");
                                    Save(iSolicitudInfo);
                                }
                            }
                        }
                        else
                        {
                            // A request that has packages is put back into ListSolicitudInfo,
                            // matched by Id, if it is not already there, so Download_Metadatos
                            // will still see it.
                            if (!string.IsNullOrWhiteSpace(VerificacionInfo.IdsPaquete) && VerificacionInfo.Paquetes != null && VerificacionInfo.Paquetes.Count > 0)
                            {
                                //Se vuelve a colocar la solicitud por si se requiere descargar mas paquetes.
                                if (ListSolicitudInfo.Find(x => x.Id == iSolicitud.Id) == null)
                                    ListSolicitudInfo.Add(iSolicitud);
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        // A failure on any request marks it Detenido and saves it. The rethrow
                        // stops the remaining requests in this call, and the outer catch adds the
                        // method prefix.
                        iSolicitud.Mensaje = LORVAVEX.EVRERA.Funciones.StringLimit(ex.Message, 1000, "...");
                        iSolicitud.EstatusAuditaNET = SolicitudSAT.Status.Detenido;
                        Save(iSolicitud);
                        throw ex;
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception("ExecuteVerificacionMetadatos: " + ex.Message);
            }
        }

        private void VerificacionMetadatos(List<CLS_SolicitudInfo> ListSolicitudSAT, string RFC, CLS_SolicitudUsuario_Info SolicitudUsuario, Progreso progreso)
        {
            try
            {
                // This analysis object is only used to build the expected day list. The order
                // matters: verify (which may split), then download and import, then check that
                // imported requests are complete.
                CLS_VerificacionCFDIBAL Analisis = new CLS_VerificacionCFDIBAL(ConnectionString, "");
                ExecuteVerificacionMetadatos(ListSolicitudSAT, RFC);

                // Download_Metadatos receives the list after verification, including any children
                // that division added to it.
                Download_Metadatos(ListSolicitudSAT, SolicitudUsuario, progreso);

               
                foreach (CLS_SolicitudInfo iSolicitudSAT in ListSolicitudSAT)
                {
                    if (iSolicitudSAT.Imported)
                    {
                        CLS_SatCfdiDiario_BAL _SatCfdiDiarioBAL = new CLS_SatCfdiDiario_BAL(ConnectionString);
                        List<Diario> Fechas = new List<Diario>();
                        // Counts whole days between the bounds; for example, day 1 to day 31 of a
                        // month gives 30. CargarListaDiario then expands the start date and that
                        // count into the expected days.
                        int days = (iSolicitudSAT.FechaFinal - iSolicitudSAT.FechaInicial).Days;
                        Fechas = Analisis.CargarListaDiario(iSolicitudSAT.FechaInicial, days, Fechas);
                        // Loads the imported daily-count rows for the same date range, to compare
                        // against the expected days.
                        List<CLS_SatCfdiDiarioInfo> DiariosImportados = _SatCfdiDiarioBAL.GetEntityObjectByRank(iSolicitudSAT.FechaInicial, iSolicitudSAT.FechaFinal);
                        bool AllClean = true;
                        foreach (Diario IDiario in Fechas)
                        {
                            if (DiariosImportados != null && DiariosImportados.FindAll(x => x.Fecha == IDiario.Fecha) == null)
                            {
                                CLS_SolicitudInfo SolicitudMetadatosCorrectiva = new CLS_SolicitudInfo();
                                SolicitudMetadatosCorrectiva = BuildSolicitudSAT(SolicitudUsuario, RFC, "Metadatos");
                                SolicitudMetadatosCorrectiva.ProjectId = SolicitudUsuario.IdProject;
                                SolicitudMetadatosCorrectiva.Id = Save(SolicitudMetadatosCorrectiva);
                                ListSolicitudSAT.Add(SolicitudMetadatosCorrectiva);
                                AllClean = false;

                            }
                        }
                        // When no corrective request was added for this request, it is closed as
                        // Finalizado, Processed and valid, and saved.
                        if (AllClean)
                        {
                            iSolicitudSAT.EstatusAuditaNET = SolicitudSAT.Status.Finalizado;
                            iSolicitudSAT.Processed = true;
                            iSolicitudSAT.IsValid = true;
                            Save(iSolicitudSAT);
                        }
                    }
                }
            }
            catch
            {
                // The bare rethrow keeps the original stack, and the only prefix the error gets is
                // StartDescargaMetadatos's.
                throw;
            }
        }

        private void Download_Metadatos(List<CLS_SolicitudInfo> ListSolicitudSAT, CLS_SolicitudUsuario_Info SolicitudUsuario, Progreso progreso)
        {
            // The sending helper gets both connection strings through its constructor and again
            // through its properties, and works from the application base directory.
            CLS_EnvioSolicitudUsuario EnvioSolicitudUsuario = new CLS_EnvioSolicitudUsuario(ConnectionString, ConnectionStringCentral
            )
            {
                ConnectionString = ConnectionString,
                ConnectionStringCentral = ConnectionStringCentral
            };
            EnvioSolicitudUsuario.ExecutionPath = AppDomain.CurrentDomain.BaseDirectory;

            CLS_MetadatosSAT_BAL iMetadatosSATBAL = new CLS_MetadatosSAT_BAL(ConnectionString);
            // Total de CFDI en la Solicitud
            int TotalCFDIs = 0;
            DataTable dtMetadatos = null;
            // Used to find each request's stored verification, and through it the package list to
            // download.
            CLS_Verificacion_BAL Verificacion_BAL = new CLS_Verificacion_BAL(ConnectionString);
            Verificacion_BAL.ConnectionString = ConnectionString;

            // The division is done in floating point. Example: 2 requests give 100 / 6, about
            // 16.67. An empty list gives infinity and the loop does not run.
            double progreso_unidad = (double)(100.0 / (ListSolicitudSAT.Count * 3));
            foreach (CLS_SolicitudInfo iSolicitudInfo in ListSolicitudSAT)
            {
                try
                {
                    //Descargar solo los que ya estan verificados
                    if (!iSolicitudInfo.Verified)
                        continue;
                    Funciones.Log("Descargar paquetes... ", (string.Format("DescargarMetadatos_{0}", SolicitudUsuario.IdProject)));
                    //Extrae el IdVerificación a partir del IDSolicitudSAT
                    CLS_VerificacionInfo _VerificacionInfo = Verificacion_BAL.GetVerificacionbyIdSolicitudSAT(iSolicitudInfo.IdSolicitud);
                    // Progress values are absolute for the current request, not cumulative. For
                    // example, with two requests the unit is about 16.67, and each request reports
                    // about 16.67, 33.33 and 50, then 100.
                    if (progreso != null)
                        progreso.Invoke(progreso_unidad);
                    if (_VerificacionInfo != null && _VerificacionInfo.Paquetes != null)
                    {
                        // A verification with zero CFDIs on both objects and no packages marks
                        // everything done and skips download. These flags are only persisted
                        // through the status file that StartDescargaMetadatos writes.
                        if (_VerificacionInfo.NumeroCFDIs == 0 && iSolicitudInfo.NumeroCFDIs == 0 &&
                            _VerificacionInfo.Paquetes.Count == 0)
                        {
                            iSolicitudInfo.Downloaded = true;
                            iSolicitudInfo.Imported = true;
                            iSolicitudInfo.Processed = true;
                            iSolicitudInfo.IsValid = true;
                            continue;
                        }

                        //Realizando Descarga
                        string rutawebsac = "";
                        // Downloads run only for Terminada or DescargaFallida, so a failed
                        // download is retried on a later run. An empty returned path counts as a
                        // failure.
                        if (iSolicitudInfo.EstatusAuditaNET == SolicitudSAT.Status.Terminada ||
                            iSolicitudInfo.EstatusAuditaNET == SolicitudSAT.Status.DescargaFallida)
                        {
                            try
                            {
                                rutawebsac = EnvioSolicitudUsuario.DownloadPackage(iSolicitudInfo, _VerificacionInfo);
                                if (string.IsNullOrWhiteSpace(rutawebsac)) throw new Exception("Los metadatos no fueron descargados");
                                
                                iSolicitudInfo.EstatusAuditaNET = SolicitudSAT.Status.Descargada;
                                Save(iSolicitudInfo);
                            }
                            catch (Exception ex)
                            {
                                // A failed download marks the request DescargaFallida and stops
                                // the user request in two places: the central copy, found by
                                // IdInterno through the system connection, and the project copy,
                                // saved from the object passed in. The loop continues, and the
                                // record lookup below still gets a chance.
                                iSolicitudInfo.Mensaje = LORVAVEX.EVRERA.Funciones.StringLimit(ex.Message, 1000, "...");
                                iSolicitudInfo.EstatusAuditaNET = SolicitudSAT.Status.DescargaFallida;
                                Save(iSolicitudInfo);

                                //Actualizar Solicitud de usuario
                                CLS_SolicitudUsuario_BAL _SolicitudUsuarioGeneralBAL = new CLS_SolicitudUsuario_BAL(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString);
                                CLS_SolicitudUsuario_Info _SolicitudUsuarioGeneralInfo = _SolicitudUsuarioGeneralBAL.GetEntityObjectByIdInterno(SolicitudUsuario.IdInterno);
                                _SolicitudUsuarioGeneralInfo.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Detenido;
                                _SolicitudUsuarioGeneralBAL.Save(_SolicitudUsuarioGeneralInfo);


                                SolicitudUsuario.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Detenido;
                                CLS_SolicitudUsuario_BAL _SolicitudUsuarioBAL = new CLS_SolicitudUsuario_BAL(ConnectionString);
                                _SolicitudUsuarioBAL.Save(SolicitudUsuario);
                            }
                        }

                        //Buscar en la base de datos descargados para no repetir el nombre
                        if (progreso != null)
                            progreso.Invoke(progreso_unidad * 2);

                        // When this pass produced no path, the first download record stored for
                        // this idsolicitud supplies the zip path. Single quotes in the id are
                        // doubled so the filter string stays valid.
                        if (string.IsNullOrWhiteSpace(rutawebsac))
                        {
                            List<CLS_DescargaInfo> Descargas = new CLS_Descarga_BAL(_ConnectionString)
                            {
                                ConnectionString = _ConnectionString
                            }.GetEntityObjectByFilter("idsolicitud='" + (iSolicitudInfo.IdSolicitud ?? "").Replace("'", "''") + "'");
                            if (Descargas.Count != 0)
                                rutawebsac = Descargas[0].RutaZip;
                        }
                        // Downloaded is set only when a zip path is known. Without one the request
                        // is skipped before import.
                        if (!string.IsNullOrWhiteSpace(rutawebsac)) iSolicitudInfo.Downloaded = true;

                        if (!iSolicitudInfo.Downloaded)
                            continue;

                        // Import reads the folder that holds the zip. It runs only for Descargada
                        // or ImportacionFallida, so a request already imported is not imported
                        // again when a run resumes.
                        string CarpetaDescarga = Path.GetDirectoryName(rutawebsac);
                        if (iSolicitudInfo.EstatusAuditaNET == SolicitudSAT.Status.Descargada ||
                            iSolicitudInfo.EstatusAuditaNET == SolicitudSAT.Status.ImportacionFallida)
                        {
                            try
                            {
                                dtMetadatos = EnvioSolicitudUsuario.LoadFiles(CarpetaDescarga, SolicitudUsuario.IdProject);

                                Funciones.Log(string.Format("Total Rows: {0} ", dtMetadatos.Rows.Count), (string.Format("DescargarMetadatos_{0}", SolicitudUsuario.IdProject)));
                                Funciones.Log("Importación Iniciada... ", (string.Format("DescargarMetadatos_{0}", SolicitudUsuario.IdProject)));
                                // The same table feeds the metadata import and the daily CFDI
                                // counts. Both must succeed before the request becomes Importada.
                                iMetadatosSATBAL.ImportMetadata(dtMetadatos, SolicitudUsuario.IdProject);
                                new CLS_EnvioSolicitudUsuario(ConnectionString, "").SaveCfdiDiario(dtMetadatos, SolicitudUsuario);

                                iSolicitudInfo.EstatusAuditaNET = SolicitudSAT.Status.Importada;
                                iSolicitudInfo.Imported = true;
                                Save(iSolicitudInfo);
                            }
                            catch (Exception ex)
                            {
                                // A failed import leaves Imported false and sets
                                // ImportacionFallida, which the status check above accepts on the
                                // next run.
                                iSolicitudInfo.Mensaje = LORVAVEX.EVRERA.Funciones.StringLimit(ex.Message, 1000, "...");
                                iSolicitudInfo.EstatusAuditaNET = SolicitudSAT.Status.ImportacionFallida;

                                Save(iSolicitudInfo);
                            }
                        }

                        Funciones.Log("Importación completada... ", (string.Format("DescargarMetadatos_{0}", SolicitudUsuario.IdProject)));
                        TotalCFDIs += iSolicitudInfo.NumeroCFDIs;


                        // The request's last steps report three units and then 100, followed by a
                        // one-second pause before the next request.
                        if (progreso != null)
                            progreso.Invoke(progreso_unidad * 3);

                        if (progreso != null)
                            progreso.Invoke(100);
                        Thread.Sleep(1000);
                    }
                    else
                    {
                        //Dummy table of metadata
                        iSolicitudInfo.Mensaje =
                            LORVAVEX.EVRERA.Funciones.StringLimit("No se encontraron paquetes a descargar", 1000, "...");
                        iSolicitudInfo.EstatusAuditaNET = SolicitudSAT.Status.Finalizado;
                        Save(iSolicitudInfo);

                        CLS_EnvioSolicitudUsuario EnvioSolicitudVacia =
                            new CLS_EnvioSolicitudUsuario(ConnectionString, "");

                        DataTable dummy = new DataTable("EmptyMetadata");
                        EnvioSolicitudVacia?.CargarEstructuraTabla(dummy);

                        EnvioSolicitudVacia?.SaveCfdiDiario(dummy, SolicitudUsuario);
                    }
                }
                catch (Exception ex)
                {

                    // Any other failure stops only this request (Detenido, saved) and the loop
                    // moves on. Nothing is rethrown, so StartDescargaMetadatos still writes the
                    // status file.
                    iSolicitudInfo.Mensaje = LORVAVEX.EVRERA.Funciones.StringLimit(ex.Message, 1000, "...");
                    iSolicitudInfo.EstatusAuditaNET = SolicitudSAT.Status.Detenido;
                    Save(iSolicitudInfo);
                }
            }
        }
        private void ExecuteDividirSolicitudSAT(CLS_SolicitudInfo solicitudInfo, List<CLS_SolicitudInfo> ListSolictudInfo, string RFC)
        {
            try
            {
                //Preguntar si el usuario quiere que se agrupen los rangos de fecha, por ahora se agruparan.
                DataTable _DtRangos = LORVAVEX.EVRERA.Funciones.SplitDate(solicitudInfo.FechaInicial, solicitudInfo.FechaFinal, 2, LORVAVEX.EVRERA.Funciones.eSplitDateMode.Auto);

                // One clone is reused as a scratch object for every row.
                // BuildSolicitudSATbySolicitudSATExistente copies the fields into a new object, so
                // each child is independent. All children share one FechaSolicitud, captured once,
                // and take the parent's IdSolicitud as Padre.
                CLS_SolicitudInfo SolicitudSAT = solicitudInfo.Clone() as CLS_SolicitudInfo;
                DateTime Fecha = DateTime.Now;
                foreach (DataRow Drow in _DtRangos.Rows)
                {
                    SolicitudSAT.FechaInicial = Convert.ToDateTime(Drow[0].ToString());
                    SolicitudSAT.FechaFinal = Convert.ToDateTime(Drow[1].ToString());
                    SolicitudSAT.Padre = solicitudInfo.IdSolicitud;
                    SolicitudSAT.FechaSolicitud = Fecha;
                    ListSolictudInfo.Add(BuildSolicitudSATbySolicitudSATExistente(SolicitudSAT));
                }
                // The parent leaves the caller's list only after its children are added. The
                // caller iterates a copy, so the removal does not disturb that loop, and the
                // parent is saved separately.
                ListSolictudInfo.Remove(solicitudInfo);
            }
            catch (Exception ex)
            {
                throw new Exception("ExecuteDividirSolicitudSAT: " + ex.Message);
            }
        }

        /// <summary>
        /// Realiza la solicitud del Conteo de comprobantes
        /// </summary>
        /// <param name="SolicitudUsuario">Solicitud del usuario</param>
        /// <returns></returns>
        public int StartConteoComprobantes(CLS_SolicitudUsuario_Info SolicitudUsuario)
        {
            try
            {
                // Defaults to 1 for the single-request path. The range path replaces it with the
                // number of requests saved.
                int SatelitesSent = 1;

                DataTable DtMetadataResult = new DataTable();
                CLS_MetadatosSAT_BAL MetadatosSATBAL = new CLS_MetadatosSAT_BAL(ConnectionString);
                CLS_MetadatosHistoricos_BAL HistoricoBAL = new CLS_MetadatosHistoricos_BAL(ConnectionString);
                CLS_EnvioSolicitudUsuario _EnvioSolicitudUsuario = new CLS_EnvioSolicitudUsuario(ConnectionString, "");

                CLS_CompaniaBAL CompaniaBAL = new CLS_CompaniaBAL()
                {
                    ConnectionString = ConnectionString
                };
                CLS_CompaniaInfo CompaniaInfo = CompaniaBAL.GetCompaniaInfo();
                // A company without an RFC cannot produce requests, so the method throws. The
                // error ends up logged and the method returns 0.
                if (CompaniaInfo == null || string.IsNullOrWhiteSpace(CompaniaInfo.Rfc)) throw new Exception("No se ha configurado los datos de la empresa");

                // IsAHistoric chooses the historic metadata tables over the current ones, and
                // TipoComprobante chooses emitted or received. Each query takes the user range and
                // the company RFC.
                if (SolicitudUsuario.IsAHistoric)
                {
                    if (SolicitudUsuario.TipoComprobante == CLS_SolicitudUsuario_Info.Tipo_Comprobante.Emitidos)
                    {
                        DtMetadataResult = HistoricoBAL.GetTableEmitidos(SolicitudUsuario.FechaInicial, SolicitudUsuario.FechaFinal, CompaniaInfo.Rfc);
                    }
                    else
                    {
                        DtMetadataResult = HistoricoBAL.GetTableRecibidos(SolicitudUsuario.FechaInicial, SolicitudUsuario.FechaFinal, CompaniaInfo.Rfc);
                    }
                }
                else
                {
                    if (SolicitudUsuario.TipoComprobante == CLS_SolicitudUsuario_Info.Tipo_Comprobante.Emitidos)
                    {
                        DtMetadataResult = MetadatosSATBAL.GetTableEmitidos(SolicitudUsuario.FechaInicial, SolicitudUsuario.FechaFinal, CompaniaInfo.Rfc);
                    }
                    else
                    {
                        DtMetadataResult = MetadatosSATBAL.GetTableRecibidos(SolicitudUsuario.FechaInicial, SolicitudUsuario.FechaFinal, CompaniaInfo.Rfc);
                    }
                }

                // No metadata rows means nothing to download, so no request is created.
                if (DtMetadataResult.Rows.Count == 0) return (0);
                // Totla CFDI de Metadatos
                object Total = DtMetadataResult.Compute("SUM(Cantidad)", string.Empty);
                // SUM(Cantidad) is DBNull when every value is null, and that becomes 0. For
                // example, rows of 120,000 and 90,000 sum to 210,000; above _LimiteCFDIsSAT this
                // produces one request per range, otherwise a single CFDI request.
                int ReinicializarCantidad = Convert.ToInt32(Total == DBNull.Value ? 0 : Total);
                if (ReinicializarCantidad > CLS_EnvioSolicitudUsuario._LimiteCFDIsSAT)
                {
                    // This returns the number of ranges saved, and throws if building them failed.
                    SatelitesSent = BuildSolicitudSATByRango(SolicitudUsuario, CompaniaInfo.Rfc, DtMetadataResult);
                }
                else
                {
                    // The single request covers the user request's whole range with type "CFDI",
                    // and the method returns the default 1.
                    CLS_SolicitudInfo SolicitudSATMetadatos = new CLS_SolicitudInfo();
                    SolicitudSATMetadatos = BuildSolicitudSAT(SolicitudUsuario, CompaniaInfo.Rfc, "CFDI");
                    Save(SolicitudSATMetadatos);
                }

                return SatelitesSent;
            }
            catch (Exception ex)
            {
                // Every failure is logged to CheckingConteoComprobantes and returns 0, the same
                // value as an empty result.
                Funciones.Log("StartConteoComprobantes: " + ex.Message, "CheckingConteoComprobantes");
                return 0;
            }
        }

        /// <summary>
        /// Realiza la descarga de metadatos del SAT
        /// </summary>
        /// <param name="SolicitudUsuario">Solicitud de Usuario por la que se descargaran los metadatos</param>
        /// <returns>Total de CFDIs</returns>
        public int DescargarMetadatos(CLS_SolicitudUsuario_Info SolicitudUsuario)
        {
            try
            {
                Funciones.Log("----------------------------------------------------------------------------------------------------", (string.Format("DescargarMetadatos_{0}", SolicitudUsuario.IdProject)));
                Funciones.Log(string.Format("Solicitud: {0} | ProjectId: {1} | Tipo: {2}", SolicitudUsuario.Id, SolicitudUsuario.IdProject, SolicitudUsuario.TipoSolicitud), (string.Format("DescargarMetadatos_{0}", SolicitudUsuario.IdProject)));
                // Total de CFDI en la Solicitud
                int TotalCFDIs = 0;

                // Inicializando
                CLS_AnalisisMetadatos _VerificacionP = new CLS_AnalisisMetadatos("");
                // The analysis object is created with an empty connection and pointed at this
                // instance's database afterwards.
                _VerificacionP.ConnectionString = ConnectionString;
                CLS_EnvioSolicitudUsuario _EnvioSolicitudUsuario = new CLS_EnvioSolicitudUsuario(ConnectionString, "");
                CLS_MetadatosSAT_BAL iMetadatosSATBAL = new CLS_MetadatosSAT_BAL(ConnectionString);
                _EnvioSolicitudUsuario.ExecutionPath = AppDomain.CurrentDomain.BaseDirectory;

                CLS_CompaniaBAL CompaniaBAL = new CLS_CompaniaBAL()
                {
                    ConnectionString = ConnectionString
                };
                // Realizar consulta para obtener los datos de la compañía
                CLS_CompaniaInfo CompaniaInfo = CompaniaBAL.GetCompaniaInfo();
                if (CompaniaInfo == null) throw new Exception("No se encontraron datos de la Compania");
                Funciones.Log("RFC_Solicitante: " + CompaniaInfo.Rfc + " ", (string.Format("DescargarMetadatos_{0}", SolicitudUsuario.IdProject)));
                // A stand-alone SAT request built for this run. Emitted requests fill RFCEmisor,
                // received ones fill RFCReceptor, and any other type leaves both empty.
                CLS_SolicitudInfo SolicitudSAT = new CLS_SolicitudInfo()
                {
                    FechaSolicitud = SolicitudUsuario.Fecha,
                    FechaInicial = SolicitudUsuario.FechaInicial,
                    FechaFinal = SolicitudUsuario.FechaFinal,
                    RFCSolicitante = CompaniaInfo.Rfc,
                    RFCEmisor = SolicitudUsuario.TipoComprobante == CLS_SolicitudUsuario_Info.Tipo_Comprobante.Emitidos ? CompaniaInfo.Rfc : "",
                    RFCReceptor = SolicitudUsuario.TipoComprobante == CLS_SolicitudUsuario_Info.Tipo_Comprobante.Recibidos ? CompaniaInfo.Rfc : ""
                };

                #region [============Envio de Solicitudes============]

                // The request is saved right after sending, so its returned status is stored even
                // if the checks below throw.
                Funciones.Log("Enviar Solicitud... ", (string.Format("DescargarMetadatos_{0}", SolicitudUsuario.IdProject)));
                // Realizar el envio de Solicitudes
                _VerificacionP.ExecEnviarSolicitud(SolicitudSAT);
                
                //Guardando Solicitud
                Save(SolicitudSAT);

                // A null CodEstatus after sending means no status was received, and Mensaje
                // becomes the error.
                if (SolicitudSAT.CodEstatus == null)
                    throw new Exception(SolicitudSAT.Mensaje);

                // The check is a substring match, so any code containing "5003" aborts with the
                // range-too-large message.
                if (SolicitudSAT.CodEstatus.Contains("5003"))
                    throw new Exception("La solicitud excede el limite de [comprobantes] comprobantes. Reduzca el rango de fechas.");
                #endregion [=====Envio de Solicitudes=====]

               

                #region [=========Verificacion de Solicitudes=========]
                Funciones.Log("Verificar Solicitud... ", (string.Format("DescargarMetadatos_{0}", SolicitudUsuario.IdProject)));
                // Realizar la verificación de la Solicitud
                CLS_VerificacionInfo _VerificacionInfo = _VerificacionP.ExecVerificarSolicitud(SolicitudSAT);
                DataTable dtMeta = null;
                // A verification with no package list is treated as a request without metadata.
                if (_VerificacionInfo != null && _VerificacionInfo.Paquetes != null && _VerificacionInfo.Paquetes.Count > 0)
                {
                    //Total de CFDIs segun al verificar la solicitud
                    TotalCFDIs = _VerificacionInfo.NumeroCFDIs;

                    #region [========Descarga de Paquetes========]
                    // From here on a failure throws, and the catch below logs it and adds the
                    // method prefix.
                    Funciones.Log("Descargar paquetes... ", (string.Format("DescargarMetadatos_{0}", SolicitudUsuario.IdProject)));

                    //Realizando Descarga
                    string rutawebsac = _EnvioSolicitudUsuario.DownloadPackage(SolicitudSAT, _VerificacionInfo);
                    // An empty or null path aborts before anything is imported.
                    if (string.IsNullOrEmpty(rutawebsac)) throw new Exception("Los metadatos no fueron descargados");
                    string CarpetaDescarga = Path.GetDirectoryName(rutawebsac);

                    #endregion [=====Descarga de Paquetes=====]
                    // The files in the zip's folder become the metadata table. The same table is
                    // imported and later used to build date ranges.
                    dtMeta = _EnvioSolicitudUsuario.LoadFiles(CarpetaDescarga, SolicitudUsuario.IdProject);

                    Funciones.Log(string.Format("Total Rows: {0} ", dtMeta.Rows.Count), (string.Format("DescargarMetadatos_{0}", SolicitudUsuario.IdProject)));
                    Funciones.Log("Importación Iniciada... ", (string.Format("DescargarMetadatos_{0}", SolicitudUsuario.IdProject)));
                    //Enviar a la Bóveda SAT
                    iMetadatosSATBAL.ImportMetadata(dtMeta, SolicitudUsuario.IdProject);

                    Funciones.Log("Importación completada... ", (string.Format("DescargarMetadatos_{0}", SolicitudUsuario.IdProject)));
                    // The existing SAT requests for this user request, together with the verified
                    // total, decide what gets created next.
                    List<CLS_SolicitudInfo> SolicitudesSAT = GetSolicitudesSATByIdUsuario(SolicitudUsuario.IdInterno, ConnectionString);

                    // No list, or an empty list with the total under _LimiteCFDIsSAT, creates one
                    // CFDI request. An empty list with the total at or above the limit creates one
                    // per range. An existing list at or above the limit closes those requests and
                    // rebuilds ranges. An existing list under the limit creates nothing.
                    if (SolicitudesSAT == null || (SolicitudesSAT.Count < 1 && TotalCFDIs < CLS_EnvioSolicitudUsuario._LimiteCFDIsSAT))
                    {
                        Save(BuildSolicitudSAT(SolicitudUsuario, CompaniaInfo.Rfc, "CFDI"));
                    }
                    else if (SolicitudesSAT.Count < 1 && TotalCFDIs >= CLS_EnvioSolicitudUsuario._LimiteCFDIsSAT)
                    {
                        BuildSolicitudSATByRango(SolicitudUsuario, CompaniaInfo.Rfc, dtMeta);
                    }
                    else if (SolicitudesSAT != null && SolicitudesSAT.Count > 0 && TotalCFDIs >= CLS_EnvioSolicitudUsuario._LimiteCFDIsSAT)
                    {
                        BuildSolicitudUsuarioBySolicitudSATExistente(SolicitudUsuario, SolicitudesSAT, CompaniaInfo.Rfc, dtMeta);
                    }

                    Funciones.Log("TotalComprobantes: " + TotalCFDIs, (string.Format("DescargarMetadatos_{0}", SolicitudUsuario.IdProject)));

                }
                else
                {
                    Funciones.Log("Total Rows: 0 | SOLICITUD SIN METADATOS", (string.Format("DescargarMetadatos_{0}", SolicitudUsuario.IdProject)));
                }
                #endregion [=======Verificacion de Solicitudes=======]

                // Returns the verified total, or 0 when the verification had no packages.
                return TotalCFDIs;
            }
            catch (Exception ex)
            {
                Funciones.Log("ERROR: " + ex.Message, (string.Format("DescargarMetadatos_{0}", SolicitudUsuario.IdProject)));
                throw new Exception("DescargarMetadatos: " + ex.Message);
            }
            finally
            {
                // The separator line is logged whether the method returned or threw.
                Funciones.Log("----------------------------------------------------------------------------------------------------", (string.Format("DescargarMetadatos_{0}", SolicitudUsuario.IdProject)));
            }
        }

        /// <summary>
        /// Obtiene la lista de solicitudes SAT a partir del Id de Solicitud de Usuario
        /// </summary>
        /// <param name="IdSolicitudUsuario">Id de Solicitud de Usuario</param>
        /// <param name="sConnectionString">En caso de necesitarlo la conexion</param>
        /// <returns>Lista de solicitudes SAT</returns>
        public List<CLS_SolicitudInfo> GetSolicitudesSATByIdUsuario(String IdSolicitudUsuario, String sConnectionString)
        {
            // The DAL runs this query on the connection string passed in.
            return SolicitudDAL.GetSolicitudesSATByIdUsuario(IdSolicitudUsuario, sConnectionString);
        }
        public List<CLS_SolicitudInfo> GetSolicitudesSATByIdUsuario(String IdSolicitudUsuario)
        {
            // The DAL uses its own connection for this query.
            return SolicitudDAL.GetSolicitudesSATByIdUsuario(IdSolicitudUsuario);
        }

        /// <summary>
        /// Construccion de Solicitud para Envio.
        /// </summary>
        /// <param name="SolicitudUsuario">Solicitud de un usuario proviniente de Centrales</param>
        /// <param name="TipoSolicitud">Motor bajo el que se correra la Solicitud</param>
        /// <returns>Solicitud Lista para ser Enviada, Validada o Descargada</returns>
        private static CLS_SolicitudInfo BuildSolicitudSAT(CLS_SolicitudUsuario_Info SolicitudUsuario, string RFC, string TipoSolicitud)
        {
            try
            {
                // FechaSolicitud copies the user request's date, and the expiry check in
                // verification counts hours from it. New requests start as Nueva with no Padre,
                // and any exception while building returns null.
                return new CLS_SolicitudInfo()
                {
                    IdSolicitudUsuario = SolicitudUsuario.IdInterno,
                    FechaSolicitud = SolicitudUsuario.Fecha,
                    FechaInicial = SolicitudUsuario.FechaInicial,
                    FechaFinal = SolicitudUsuario.FechaFinal,
                    RFCSolicitante = RFC,
                    RFCEmisor = SolicitudUsuario.TipoComprobante == CLS_SolicitudUsuario_Info.Tipo_Comprobante.Emitidos ? RFC : "",
                    RFCReceptor = SolicitudUsuario.TipoComprobante == CLS_SolicitudUsuario_Info.Tipo_Comprobante.Recibidos ? RFC : "",
                    EstatusAuditaNET = SolicitudSAT.Status.Nueva,
                    TipoSolicitud = TipoSolicitud,
                    Padre = ""
                };
            }
            catch (Exception)
            {
                return null;
            }
        }

        /// <summary>
        /// Duplica la Informacion con la misma IdSolicitudSAT Padre para Verificarla por separado
        /// </summary>
        /// <param name="SolicitudInfo">Solicitud Padre que exedio limite de CFDIs</param>
        /// <returns></returns>
        private CLS_SolicitudInfo BuildSolicitudSATbySolicitudSATExistente(CLS_SolicitudInfo SolicitudInfo)
        {
            // Copies only the identity, dates and RFCs. The status is reset to Nueva, and Id,
            // CodEstatus, counts and flags are left at their defaults, so the child is inserted as
            // a new row and sent for the first time.
            return new CLS_SolicitudInfo()
            {
                IdSolicitudUsuario = SolicitudInfo.IdSolicitudUsuario,
                FechaSolicitud = SolicitudInfo.FechaSolicitud,
                FechaInicial = SolicitudInfo.FechaInicial,
                FechaFinal = SolicitudInfo.FechaFinal,
                RFCSolicitante = SolicitudInfo.RFCSolicitante,
                RFCEmisor = SolicitudInfo.RFCEmisor,
                RFCReceptor = SolicitudInfo.RFCReceptor,
                EstatusAuditaNET = SolicitudSAT.Status.Nueva,
                TipoSolicitud = SolicitudInfo.TipoSolicitud,
                Padre = string.IsNullOrWhiteSpace(SolicitudInfo.Padre) ? "" : SolicitudInfo.Padre
            };
        }
        /// <summary>
        /// Metodo que se encarga de generar en base a una consulta de metadatos las solicitudes SAT por RFC, de igual forma se encarga de desvincular las fechas creando un nuevo rango.
        /// </summary>
        /// <param name="SolicitudUsuario">Información de Solicitud Usuario</param>
        /// <param name="dtMetadatos">Información de Metadatos</param>
        private int BuildSolicitudSATByRango(CLS_SolicitudUsuario_Info SolicitudUsuario, string RFC, DataTable dtMetadatos)
        {
            try
            {
                #region [=========Separacion Solicitudes=========]
                List<CLS_EnvioSolicitudUsuario.Rango> ListaRangos = new List<CLS_EnvioSolicitudUsuario.Rango>();

                // The ranges come from GenerarRangosFechas, given the user request and its
                // metadata table. A null or empty result throws before anything is saved.
                ListaRangos =
                    new CLS_EnvioSolicitudUsuario(ConnectionString, "")
                        .GenerarRangosFechas(SolicitudUsuario, dtMetadatos);

                if (ListaRangos == null || ListaRangos.Count < 1) throw new Exception("La lista de fechas esta vacia");

                foreach (CLS_EnvioSolicitudUsuario.Rango Rango in ListaRangos)
                {
                    // Each range becomes a CFDI request stamped with the current time as
                    // FechaSolicitud, instead of the user request's date.
                    CLS_SolicitudInfo SolicitudSATMetadatos = new CLS_SolicitudInfo()
                    {
                        IdSolicitudUsuario = SolicitudUsuario.IdInterno,
                        FechaSolicitud = DateTime.Now,
                        FechaInicial = Rango.Inicial,
                        FechaFinal = Rango.Final,
                        RFCSolicitante = RFC,
                        RFCEmisor = SolicitudUsuario.TipoComprobante == CLS_SolicitudUsuario_Info.Tipo_Comprobante.Emitidos ? RFC : "",
                        RFCReceptor = SolicitudUsuario.TipoComprobante == CLS_SolicitudUsuario_Info.Tipo_Comprobante.Recibidos ? RFC : "",
                        EstatusAuditaNET = SolicitudSAT.Status.Nueva,
                        TipoSolicitud = "CFDI",
                        Padre = ""
                    };
                    Save(SolicitudSATMetadatos);
                }
                // Returns how many requests were saved; for example, three ranges give three
                // inserts and a return of 3.
                return ListaRangos.Count;
                #endregion [=====Separacion Solicitudes=====]
            }
            catch (Exception ex)
            {
                throw new Exception("BuildSolicitudSATByRango: " + ex.Message);
            }
        }

        /// <summary>
        /// Metodo que se encarga de generar en base a una consulta de metadatos las solicitudes SAT por RFC, de igual forma se encarga de desvincular las fechas creando un nuevo rango.
        /// </summary>
        /// <param name="SolicitudUsuario">Informacion de Solicitud Usuario</param>
        /// <param name="ListSolicitudesSAT">Informacion de SolicitudesSAT</param>
        /// <param name="dtMetadatos">Información de Metadatos</param>
        private int BuildSolicitudUsuarioBySolicitudSATExistente(CLS_SolicitudUsuario_Info SolicitudUsuario, List<CLS_SolicitudInfo> ListSolicitudesSAT, string RFC, DataTable dtMetadatos)
        {
            try
            {
                // All existing requests are closed as Finalizado before the new ranges are built.
                // If range generation then fails, they stay closed and the error is rethrown.
                foreach (CLS_SolicitudInfo iSolicitudSAT in ListSolicitudesSAT)
                {
                    iSolicitudSAT.Mensaje = "Solicitud finalizada por superar el limite de comprobantes";
                    iSolicitudSAT.EstatusAuditaNET = SolicitudSAT.Status.Finalizado;
                    Save(iSolicitudSAT);
                }

                #region [=========Separacion Solicitudes=========]
                List<CLS_EnvioSolicitudUsuario.Rango> ListaRangos = new List<CLS_EnvioSolicitudUsuario.Rango>();

                // Unlike BuildSolicitudSATByRango, this uses the helper's parameterless
                // constructor.
                ListaRangos = new CLS_EnvioSolicitudUsuario()
                        .GenerarRangosFechas(SolicitudUsuario, dtMetadatos);

                if (ListaRangos == null || ListaRangos.Count < 1) throw new Exception("Lista de rangos vacio");

                foreach (CLS_EnvioSolicitudUsuario.Rango Rango in ListaRangos)
                {
                    // Every range creates a request with the range's own dates.
                    CLS_SolicitudInfo SolicitudSATMetadatos = new CLS_SolicitudInfo()
                    {
                        IdSolicitudUsuario = SolicitudUsuario.IdInterno,
                        FechaSolicitud = SolicitudUsuario.Fecha,
                        FechaInicial = Rango.Inicial,
                        FechaFinal = Rango.Final,
                        RFCSolicitante = RFC,
                        RFCEmisor = SolicitudUsuario.TipoComprobante == CLS_SolicitudUsuario_Info.Tipo_Comprobante.Emitidos ? RFC : "",
                        RFCReceptor = SolicitudUsuario.TipoComprobante == CLS_SolicitudUsuario_Info.Tipo_Comprobante.Recibidos ? RFC : "",
                        EstatusAuditaNET = SolicitudSAT.Status.Nueva,
                        TipoSolicitud = "CFDI",
                        Padre = ""
                    };
                    Save(SolicitudSATMetadatos);
                }
                // Returns 1 whatever the number of ranges saved.
                return (1);
                #endregion [=====Separacion Solicitudes=====]
            }
            catch (Exception ex)
            {
                throw new Exception("BuildSolicitudUsuarioBySolicitudSATExistente: " + ex.Message);
            }
        }
        private void SaveinCFDIDiario(DataTable dtMetadatos, CLS_SolicitudInfo SolicitudInfo)
        {
            try
            {
                // An empty or missing table throws a bare Exception, which reaches the caller as
                // "SaveinCFDIDiario: " plus the default message.
                if (dtMetadatos == null || dtMetadatos.Rows.Count < 1) throw new Exception();

                List<CLS_SatCfdiDiarioInfo> ListDates = CLS_SatCfdiDiario_BAL.GetDaysFromRank(SolicitudInfo.FechaInicial, SolicitudInfo.FechaFinal);
                CLS_SatCfdiDiario_BAL SatCfdiDiarioBAL = new CLS_SatCfdiDiario_BAL(ConnectionString);
                //Busqueda de Empresa para consultas de FechaEmision o FechaRecepcion
                CLS_CompaniaBAL CompaniaBAL = new CLS_CompaniaBAL()
                {
                    ConnectionString = ConnectionString
                };
                // Only the company RFC is used in the filters, not the RFCs stored on the request.
                CLS_CompaniaInfo CompaniaInfo = CompaniaBAL.GetCompaniaInfo();
               
                //Iterando las fechas disponibles
                foreach (CLS_SatCfdiDiarioInfo iCFDI in ListDates)
                {
                    string filtro = string.Empty;
                    DateTime DateString = iCFDI.Fecha;
                    // Each day's window runs from 00:00:00 to 23:59:59, one second before the next
                    // day.
                    DateTime FechaRango = iCFDI.Fecha.AddDays(1).AddSeconds(-1);
                    // A non-empty RFCEmisor on the request selects emitted counting. Otherwise
                    // received rows are counted where the company is the receiver and not also the
                    // issuer.
                    if (!string.IsNullOrWhiteSpace(SolicitudInfo.RFCEmisor))
                    {
                       
                        filtro = string.Format("FechaEmision>='{0}' AND FechaEmision<='{1}' AND RFCEmisor='{2}'", DateString, FechaRango, CompaniaInfo.Rfc);
                        iCFDI.TipoComprobante = CLS_SatCfdiDiarioInfo.Tipo.Emitidos;
                    }
                    else
                    {
                        iCFDI.TipoComprobante = CLS_SatCfdiDiarioInfo.Tipo.Recibidos;
                        filtro = string.Format("FechaEmision>='{0}' AND FechaEmision<='{1}' AND RFCReceptor='{2}' AND RFCEmisor<>'{3}'", DateString, FechaRango, CompaniaInfo.Rfc, CompaniaInfo.Rfc);
                    }

                    if (string.IsNullOrWhiteSpace(filtro)) throw new Exception("Filtro vacio.");

                    DataRow[] Resultado = dtMetadatos.Select(filtro);
                    // The count is the number of rows matching the day's filter. Days with zero
                    // matches are not saved.
                    iCFDI.Cantidad = (Resultado != null && Resultado.Length != 0) ? Resultado.Length : 0;
                    
                    iCFDI.MasQuinientos = false;

                    //---Guardar en la tabla CFDiDiario
                    if (iCFDI.Cantidad > 0)
                        SatCfdiDiarioBAL.Save(iCFDI);
                }
            }
            catch (Exception ex)
            {
                throw new Exception("SaveinCFDIDiario: " + ex.Message);
            }
        }
        public int GetCantidadSolicitudesDivididasBySolicitud(CLS_SolicitudInfo SolicitudInfoSAT)
        {
            return SolicitudDAL.GetCantidadSolicitudesDivididasBySolicitud(SolicitudInfoSAT);
        }
        public DataTable GetDescargasBySolicitudSAT(DateTime FechaInicial, DateTime FechaFinal, string TipoSolicitud)
        {
            return SolicitudDAL.GetDescargasBySolicitudSAT(FechaInicial, FechaFinal, TipoSolicitud);
        }

        /// <summary>
        /// Obtiene las Solicitudes SAT de todas las empresas a las que un Usuario tenga acceso
        /// </summary>
        /// <param name="InicialesUsuario">Iniciales del Usuario</param>
        /// <returns>Lista de Solciitudes SAT del Proyecto y Empresas a las que el Usuario tiene acceso</returns>
        public DataTable GetSolicitudesSATCorp(string InicialesUsuario)
        {
            try
            {
                //Obtiene la Lista de proyectos del usuario
                DataTable _DtSolicitudesSATCorp = null;
                // Gathers the SAT requests from every project the user's initials give access to,
                // each read from that project's own database.
                List<Project> _ListProject = CLS_ProjectPermissionFactory_BAL.GetPermissionsInstance().GetByUserInitials(InicialesUsuario).Projects;

                foreach (Project _Project in _ListProject)
                {
                    //Generación de ConnectionString
                    string _ProjectConnectionString = _Project.EbookConnectionString;

                    if (_DtSolicitudesSATCorp == null)
                    {
                        // The first project's table becomes the base, and each later one is merged
                        // in, which matches rows on a primary key when the table has one and
                        // otherwise appends them. A user with no projects gets null.
                        _DtSolicitudesSATCorp = SolicitudDAL.GetSolicitudesSATCorp(_Project, _ProjectConnectionString);
                    }
                    else
                    {
                        _DtSolicitudesSATCorp.Merge(SolicitudDAL.GetSolicitudesSATCorp(_Project, _ProjectConnectionString));
                    }
                }

                return _DtSolicitudesSATCorp;
            }
            catch (Exception ex)
            {
                // The stack trace is added to the message text because the new exception does not
                // carry the original.
                throw new Exception("GetSolicitudesCorp: " + ex.Message + " | " + ex.StackTrace);
            }
        }

        public CLS_SolicitudInfo GetByIdGenerico(string guid)
        {
            // Delegates to the DAL's GetByIdGenero with the given guid.
            return SolicitudDAL.GetByIdGenero(guid);
        }

        /// <summary>
        /// Regres las solicitudes de Usuario por Id
        /// </summary>
        /// <param name="IdSolicitudUsuario">Id de solicitud de usuario</param>
        /// <returns>lista de solicitudes de usuario SAT</returns>
        public List<CLS_SolicitudInfo> GetRequestsInfoByIDRequest(string IdSolicitudUsuario)
        {
            return SolicitudDAL.GetRequestsInfoByIDRequest(IdSolicitudUsuario);
        }
        public List<CLS_SolicitudInfo> GetSolicitudesMetadataByIdInterno(string idSolicitudUsuario)
        {
            return SolicitudDAL.GetSolicitudesMetadataByIdInterno(idSolicitudUsuario);
        }

        public List<CLS_SolicitudInfo> GetSATRequestsByParentID(CLS_SolicitudInfo SATRequest)
        {
            return SolicitudDAL.GetSATRequestsByParentID(SATRequest);
        }
        public List<CLS_SolicitudInfo> GetAllSATRequestsByIDRequest(string internalID)
        {
            return SolicitudDAL.GetAllSATRequestsByIDRequest(internalID);
        }
        public List<CLS_SolicitudInfo> GetChildSATRequests(CLS_SolicitudInfo SATRequest)
        {
            return SolicitudDAL.GetChildSATRequests(SATRequest);
        }
        public int GetMaxLevelOfDivision(CLS_SolicitudInfo satRequest)
        {
            return SolicitudDAL.GetMaxLevelOfDivision(satRequest);
        }
        public int Delete(CLS_SolicitudInfo satRequest)
        {
            return SolicitudDAL.Delete(satRequest);
        }
        public static string GetEstatusEquivalent(SolicitudSAT.Status _Status)
        {
            // Collapses detailed statuses into three labels; for example, DescargaFallida reports
            // "Aceptada" and ImportacionFallida reports "Descargada". Any status not listed, such
            // as Nueva or Finalizado, yields an empty string.
            switch (_Status)
            {
                case SolicitudSAT.Status.Aceptada:
                case SolicitudSAT.Status.Descargando:
                case SolicitudSAT.Status.Extrayendo:
                case SolicitudSAT.Status.EsperaDescarga:
                case SolicitudSAT.Status.DescargaFallida:
                case SolicitudSAT.Status.ExtraccionFallida:
                case SolicitudSAT.Status.Recuperacion:
                case SolicitudSAT.Status.EsperaRecuperacion:
                case SolicitudSAT.Status.RecuperacionFallida:
                    return "Aceptada";

                case SolicitudSAT.Status.Importando:
                case SolicitudSAT.Status.ImportacionFallida:
                    return "Descargada";

                case SolicitudSAT.Status.Importada:
                case SolicitudSAT.Status.Recuperada:
                    return "Importada";

                default:
                    return string.Empty;
            }
        }

        public string GetProcesbyEstatus(string estatus)
        {
            // Matches status names exactly and case-sensitively, grouping them into five buckets.
            // "Dividida" and "Expirada" count as Vencidas, while "Vencida" itself counts as No
            // Terminadas. An unknown name yields an empty string.
            switch (estatus)
            {
                case "Nueva":
                case "Aceptada":
                case "EnProceso":
                    return "Pendientes";
                case "Terminada":
                case "Descargando":
                case "Extrayendo":
                case "Importando":
                case "EsperaDescarga":
                case "Recuperacion":
                case "Recuperando":
                case "EsperaRecuperacion":
                case "Descargada":
                case "EnColaDescarga":
                case "PorDescargar":
                case "PorImportar":
                case "PorExtraer":
                case "Extraido":
                case "Importada":
                case "aFinalizar":
                    return "Procesando";
                case "Dividida":
                case "Expirada":
                    return "Vencidas";
                case "Error":
                case "Rechazada":
                case "Vencida":
                case "DescargaFallida":
                case "ExtraccionFallida":
                case "ImportacionFallida":
                case "RecuperacionFallida":
                case "NoRespondida":
                case "Detenido":
                case "NoLogrado":
                case "PorDividir":
                case "Desconocido":
                case "DetenidoPorEntorno":
                case "DetenidoPorSAT":
                case "ExtraccionDetenidaPorEntorno":
                case "ImportacionDetenidaPorEntorno":
                case "PaqueteIcompleto":
                case "NoEncontrada":
                case "ErrorInterno":
                    return "No Terminadas";
                case "Recuperada":
                case "Finalizado":
                    return "Terminadas";
                default:
                    return string.Empty;
            }
        }
        public void SendAlert(CLS_SolicitudInfo solicitudSAT)
        {
            try
            {
                //Company
                CLS_CompaniaInfo _CompanyInfo = new CLS_CompaniaBAL() { ConnectionString = _ConnectionString }.GetCompaniaInfo();
                // Reads the company through _ConnectionString and names it by NombreComercial, or
                // by RazonSocial when that is blank.
                string CompanyName = string.IsNullOrWhiteSpace(_CompanyInfo.NombreComercial) ? _CompanyInfo.RazonSocial : _CompanyInfo.NombreComercial;

                //Notifications
                CLS_Notifications_BAL NotificationsBAL = new CLS_Notifications_BAL();
                // The notification is framed as a process: it starts here and ends with a result
                // under the given resource key.
                CLS_StartProcess_Info StartInfo = NotificationsBAL.StartProcess();
                CLS_ResultadoProceso_Info ResultInfo = new CLS_ResultadoProceso_Info("SATPROCESS_RESOURCES_VERIFICATION");

                // Only InvoiceType Emited reads as "Emitidos", and every other value reads as
                // "Recibidos".
                string userLevel = solicitudSAT.InvoiceType == SATProcessCore.EntityObjects.Enums.SolicitudSAT.InvoiceType.Emited ? "Emitidos" : "Recibidos";

                StringBuilder _Description = new StringBuilder();
                _Description.AppendLine("La solicitud de " + solicitudSAT.TipoSolicitud + " con el ID: " + solicitudSAT.IdSolicitud + " de " + userLevel + " en [" + CompanyName + "]");
                _Description.AppendLine("del " + solicitudSAT.FechaInicial.ToShortDateString() + " al " + solicitudSAT.FechaFinal.ToShortDateString());
                // The hours shown are MaxIntentsMetadata / 2 in integer division; for example, 10
                // attempts shows 5 hours and 9 attempts shows 4.
                _Description.AppendLine(string.Format("se ha detenido, ya que alcanzó la verificación máxima de {0} horas ({1} intentos).", Properties.Settings.Default.MaxIntentsMetadata / 2, Properties.Settings.Default.MaxIntentsMetadata));

                ResultInfo.Description = "Solicitud Detenida";
                ResultInfo.Data0 = "Solicitud de Descarga Detenida";
                ResultInfo.Data1 = _Description.ToString();

                NotificationsBAL.EndProcess(StartInfo, ResultInfo);
            }
            catch (Exception)
            {
                // Errors are rethrown. In the retry-cap branch that call sits inside the
                // per-request try, so a failed alert marks the request Detenido and ends the
                // batch.
                throw;
            }
        }
        public void SendAlertStopRequest(CLS_SolicitudUsuario_Info solicitudSAT)
        {
            try
            {
                //Company
                CLS_CompaniaInfo _CompanyInfo = new CLS_CompaniaBAL() { ConnectionString = _ConnectionString }.GetCompaniaInfo();
                // Builds the same alert for a user request, identified by IdInterno, and without
                // the hour and attempt counts.
                string CompanyName = string.IsNullOrWhiteSpace(_CompanyInfo.NombreComercial) ? _CompanyInfo.RazonSocial : _CompanyInfo.NombreComercial;

                //Notifications
                CLS_Notifications_BAL NotificationsBAL = new CLS_Notifications_BAL();
                CLS_StartProcess_Info StartInfo = NotificationsBAL.StartProcess();
                CLS_ResultadoProceso_Info ResultInfo = new CLS_ResultadoProceso_Info("SATPROCESS_RESOURCES_VERIFICATION");

                // Emitidos reads as "Emitidos", and any other comprobante type reads as
                // "Recibidos".
                string userLevel = solicitudSAT.TipoComprobante == CLS_SolicitudUsuario_Info.Tipo_Comprobante.Emitidos ? "Emitidos" : "Recibidos";

                StringBuilder _Description = new StringBuilder();
                _Description.AppendLine("La solicitud de usuario " + solicitudSAT.TipoSolicitud + " con el ID: " + solicitudSAT.IdInterno + " de " + userLevel + " en [" + CompanyName + "]");
                _Description.AppendLine("del " + solicitudSAT.FechaInicial.ToShortDateString() + " al " + solicitudSAT.FechaFinal.ToShortDateString());
                _Description.AppendLine("se ha detenido.");

                ResultInfo.Description = "Solicitud Detenida";
                ResultInfo.Data0 = "Solicitud de Descarga Detenida";
                ResultInfo.Data1 = _Description.ToString();

                NotificationsBAL.EndProcess(StartInfo, ResultInfo);
            }
            catch (Exception)
            {
                throw;
            }
        }
    }
}
