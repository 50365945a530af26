using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using SATProcessCore.BusinessLayer.DownloadCenter.Interfaces;
using SATProcessCore.DataLayer.DownloadCenter;
using SATProcessCore.EntityObjects.DownloadCenter;
using System;
using System.Collections.Generic;
using System.Data;

namespace SATProcessCore.BusinessLayer.DownloadCenter
{
    /// <summary>
    /// Clase que se utiliza para controlar los campos plantilla del documento
    /// </summary>
    public class CLS_DownloadCenterTemplateFields_BAL : IDownloadCenterTemplateFields
    {
        #region [ Variables globales]

        //Nombre de la plantilla
        public const string BookName = "DownloadCenterTemplateFields";

        //DAL
        SATProcessCore.DataLayer.DownloadCenter.CLS_DownloadCenterTemplateFields_DAL TemplateFieldsDAL;

        //Vistas por defecto
        //Consulta de CFDI
        public const string DefaultView_CFDI = "CDD_CFDI";
        //Consulta de Metadatos
        public const string DefaultView_Metadatos = "CDD_Metadatos";
        //Consulta de VisoresSAT
        public const string DefaultView_Visores = "CDD_Visores";
        //Interesados
        public const string DefaultView_REPS = "CDD_REPS";
        //Retenciones
        public const string DefaultView_Retenciones = "CDD_Retenciones";
        //Declaracion anual
        public const string DefaultView_DeclaracionAnual = "CDD_DeclaracionAnual";
        //Declaracion provisional
        public const string DefaultView_DeclaracionProvisional = "CDD_DeclaracionProvisional";
        //Declaracion mensual
        public const string DefaultView_DeclaracionMensual = "CDD_DeclaracionMensual";
        //Declaracion RIF
        public const string DefaultView_DeclaracionRIF = "CDD_DeclaracionRIF";
        //Devoluciones
        public const string DefaultView_Devoluciones = "CDD_Devoluciones";
        //Contabilidad electrónica / XBRL
        public const string DefaultView_ContabilidadElectronica = "CDD_ContabilidadElectronica";
        //Ingresos (60)
        public const string DefaultView_Ingresos = "CDD_Ingresos";
        //Egresos (90)
        public const string DefaultView_Egresos = "CDD_Egresos";
        //Pagos (BA)
        public const string DefaultView_Pagos = "CDD_Pagos";
        //Opinión de cumplimiento
        public const string DefaultView_OpinionDeCumplimiento = "CDD_OpinionDeCumplimiento";
        //Acuse de cancelación
        public const string DefaultView_AcuseDeCancelacion = "CDD_AcuseDeCancelacion";
        //Situación fiscal
        public const string DefaultView_SituacionFiscal = "CDD_SituacionFiscal";

        #endregion

        #region [ Propiedades de la clase ]

        /// <summary>
        /// Cadena de conexión a la base de datos
        /// </summary>
        public string ConnectionString
        {
            get
            {
                return TemplateFieldsDAL.ConnectionString;
            }
            set
            {
                TemplateFieldsDAL.ConnectionString = value;
            }
        }

        #endregion

        /// <summary>
        /// Version stamped on the book template and on every saved view below, so all of them carry
        /// the same value after each run.
        /// </summary>
        private string TemplateVersion = "1.0.0.1";

        #region [ Métodos Públicos ]

        /// <summary>
        /// Constructor de la clase con una cadena de conexión como parámetro
        /// </summary>
        /// <param name="ConnectionString">Cadena de conexion</param>
        public CLS_DownloadCenterTemplateFields_BAL(string ConnectionString = "")
        {
            // An empty connection string is passed to the DAL unchanged; callers can set
            // ConnectionString afterwards, which writes straight through to the DAL.
            TemplateFieldsDAL = new CLS_DownloadCenterTemplateFields_DAL(ConnectionString);
        }

        /// <summary>
        /// Obtiene el listado de objetos de todos los registros
        /// </summary>
        /// <returns>Lista con todos los registros</returns>
        public List<CLS_DownloadCenterTemplateFields_Info> GetEntityObjects()
        {
            return TemplateFieldsDAL.GetEntityObjects();
        }

        /// <summary>
        /// Obtiene el objeto a partir del ID dado
        /// </summary>
        /// <param name="Id">Id a buscar</param>
        /// <returns>Objeto del Id dado</returns>
        public CLS_DownloadCenterTemplateFields_Info GetEntityObject(int Id)
        {
            return TemplateFieldsDAL.GetEntityObject(Id);
        }

        /// <summary>
        /// Obtiene el objeto a partir del Id del documento programado
        /// </summary>
        /// <param name="IdDocumentoProgramado">Id del documento programado a buscar</param>
        /// <returns>Objeto del Id dado</returns>
        public CLS_DownloadCenterTemplateFields_Info GetEntityObjectByIdDocumentoProgramado(int IdDocumentoProgramado)
        {
            return TemplateFieldsDAL.GetEntityObjectByIdDocumentoProgramado(IdDocumentoProgramado);
        }

        /// <summary>
        /// Obtiene el objeto a partir de un DataRow
        /// </summary>
        /// <param name="row">Row a partir del cual se instancia el objeto</param>
        /// <returns>Objeto instanciado</returns>
        public CLS_DownloadCenterTemplateFields_Info GetEntityObject(DataRow row)
        {
            return TemplateFieldsDAL.GetEntityObject(row);
        }

        /// <summary>
        /// Guarda el registro (Inserta/Actualiza)
        /// </summary>
        /// <param name="DocumentTypeInfo">Objeto a guardar</param>
        /// <returns>Número de filas afectadas</returns>
        public int Save(CLS_DownloadCenterTemplateFields_Info DocumentTypeInfo)
        {
            // A null entity is rejected before any DAL call, so neither Insert nor Update ever
            // receives null.
            if (DocumentTypeInfo == null)
            {
                throw new Exception("El objeto DocumentTypeInfo es nulo");
            }
            // An Id of zero marks a record that has never been stored, so it is inserted; any
            // other Id, including a negative one, goes to Update.
            if (DocumentTypeInfo.Id == 0)
            {
                return this.TemplateFieldsDAL.Insert(DocumentTypeInfo);
            }
            else
            {
                return this.TemplateFieldsDAL.Update(DocumentTypeInfo);
            }
        }

        /// <summary>
        /// Elimina el registro de forma lógica (Cambia el estatus a Eliminado)
        /// </summary>
        /// <param name="Id">Id a buscar</param>
        /// <returns>Número de filas afectadas</returns>
        public int LogicallyDelete(int Id)
        {
            return this.TemplateFieldsDAL.LogicallyDelete(Id);
        }

        /// <summary>
        /// Elimina el registro físicamente
        /// </summary>
        /// <param name="Id">Id a buscar</param>
        /// <returns>Número de filas afectadas</returns>
        public int Delete(int Id)
        {
            return this.TemplateFieldsDAL.Delete(Id);
        }

        #endregion

        #region [ Métodos Funcionales]

        /// <summary>
        /// Builds the book definition for this module. The header table is named after BookName and
        /// the detail table adds the suffix "DET", giving "DownloadCenterTemplateFieldsDET".
        /// </summary>
        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            try
            {
                //												# Id, Name , Description , IsForModule , HeaderTableName , DetailTableName , FormName , ReportName , IdService , SockceNoWhere , Status , ModelName , ForAdmin 
                CLS_BookInfo book = new CLS_BookInfo() { Description = BookName, IsForModule = true, Name = BookName, HeaderTableName = BookName, DetailTableName = BookName + "DET" };
                // The field list comes from GetTemplateFieldCollection, so the book template
                // always holds all seventeen fields, each visible and mandatory.
                CLS_Template template = new CLS_Template(BookName) { Description = BookName, Fields = GetTemplateFieldCollection(), Version = TemplateVersion };
                return new CLS_BookStructure(AssemblyName, book, BookName, template);

            }
            catch (Exception Ex)
            {
                // Any failure is rethrown with the method name prefixed, and the original
                // exception is kept as the inner exception.
                throw new Exception("GetBookStructure:  " + Ex.Message, Ex);
            }
        }



        /// <summary>
        /// Obtiene la plantilla de campos
        /// </summary>
        /// <returns>Plantilla de campos</returns>
        public CLS_Template_Field_Collection GetTemplateFieldCollection()
        {
            // Every call builds a brand new collection. The view methods rely on this, because
            // each one edits Hide and isMandatory in place and must not affect the collection
            // another view receives.
            CLS_Template_Field_Collection templateFields = new CLS_Template_Field_Collection();

            int coordenadaX, IncrementoTab;
            //						 id,   Coord_X,    Coord_Y, Name      , Type   , Letra ,    Ancho , Largo, Obligatorio, BaseCampo, Oculto, Multilinea, Solo Lectura, Es un correo, Valor por defecto, Fijo? (Encabezado o detalle)
            List<string> TemplateFields = new List<string>
                    {
                    string.Format("{0},{1},{2},Fecha Inicial,Fecha,,{3},{4},Si,0,No,No,No,No,,E", 0, 20, "FechaInicial", 110,50),
                    string.Format("{0},{1},{2},Fecha Final,Fecha,,{3},{4},Si,0,No,No,No,No,,E", 0, 60, "FechaFinal", 110,50),
                    string.Format("{0},{1},{2},Tipo Comprobante,Texto,,{3},{4},Si,0,No,No,No,No,,E", 0, 100, "TipoComprobante", 110, 1000),
                    string.Format("{0},{1},{2},Estatus,Texto,,{3},{4},Si,0,No,No,No,No,,E", 0, 140, "Estatus", 110,50),
                    string.Format("{0},{1},{2},Ejercicio,Texto,,{3},{4},Si,0,No,No,No,No,,E", 0, 180, "Ejercicio", 110, 200),
                    string.Format("{0},{1},{2},Mes Inicio,Texto,,{3},{4},Si,0,No,No,No,No,,E", 0, 220, "MesInicio", 110,50),
                    string.Format("{0},{1},{2},Mes Final,Texto,,{3},{4},Si,0,No,No,No,No,,E", 0, 260, "MesFinal", 110,50),
                    string.Format("{0},{1},{2},Motivo,Texto,,{3},{4},Si,0,No,No,No,No,,E", 0, 300, "Motivo", 110, 200),
                    string.Format("{0},{1},{2},Tipo Archivo,Texto,,{3},{4},Si,0,No,No,No,No,,E", 0, 340, "TipoArchivo", 110, 100),
                    string.Format("{0},{1},{2},Consulta Factura,Texto,,{3},{4},Si,0,No,No,No,No,,E", 0, 380, "ConsultaFactura", 110, 200),
                    string.Format("{0},{1},{2},Periodicidad,Texto,,{3},{4},Si,0,No,No,No,No,,E", 0, 420, "Periodicidad", 110,50),
                    string.Format("{0},{1},{2},Periodo,Texto,,{3},{4},Si,0,No,No,No,No,,E", 0, 460, "Periodo", 110,50),
                    string.Format("{0},{1},{2},Tipo Solicitud,Texto,,{3},{4},Si,0,No,No,No,No,,E", 0, 500, "TipoSolicitud", 110,50),
                    string.Format("{0},{1},{2},Mostrar Solicitud,Texto,,{3},{4},Si,0,No,No,No,No,,E", 0, 540, "MostrarSolicitud", 110, 100),
                    string.Format("{0},{1},{2},Tipo Documento,Texto,,{3},{4},Si,0,No,No,No,No,,E", 0, 580, "TipoDocumento", 110,50),
                    string.Format("{0},{1},{2},IdDocumentoProgramado,Numero,,{3},{4},Si,0,No,No,No,No,,E", 0, 620, "IdDocumentoProgramado", 112, 50),
                    string.Format("{0},{1},{2},Tipo Complemento,Texto,,{3},{4},Si,0,No,No,No,No,,E", 0, 660, "TipoComplemento", 110, 1000)

                    };


            // coordenadaX only feeds TabIndex; the horizontal position comes from column 0 of each
            // row.
            coordenadaX = 0;
            IncrementoTab = 4;

            foreach (string TemplateFieldStr in TemplateFields)
            {
                CLS_Template_Fields TemplateField = new CLS_Template_Fields();

                string[] TemplateFieldArr = TemplateFieldStr.Split(',');

                // The counter is raised before it is assigned, so tab order runs 4, 8, 12 ... 68
                // over the seventeen rows, following the order of the list.
                coordenadaX = coordenadaX + IncrementoTab;

                // Convert.ToInt32 throws FormatException on a non-numeric coordinate, width,
                // length or base field, which stops the whole collection from being built.
                TemplateField.Coord_X = Convert.ToInt32(TemplateFieldArr[0]);
                TemplateField.Coord_Y = Convert.ToInt32(TemplateFieldArr[1]);
                TemplateField.TabIndex = coordenadaX;

                TemplateField.FieldName = TemplateFieldArr[2];
                TemplateField.Description = TemplateFieldArr[3];

                // Type names are matched exactly, including case. A type missing from this switch
                // leaves FieldType at whatever CLS_Template_Fields sets by default.
                switch (TemplateFieldArr[4])
                {
                    case "Texto":
                        TemplateField.FieldType = "TEXTO";
                        break;
                    case "Clave":
                        TemplateField.FieldType = "CLAVE";
                        break;
                    case "Numero":
                        TemplateField.FieldType = "NUMERO";
                        // Split never yields null elements, so Letter receives the column text as
                        // is, which is an empty string for every row in the list above.
                        TemplateField.Letter = TemplateFieldArr[5] == null ? "" : TemplateFieldArr[5];
                        break;
                    case "SINO":
                        TemplateField.FieldType = "SINO";
                        break;
                    case "Fecha":
                        TemplateField.FieldType = "FECHA";
                        break;
                    case "Archivo":
                        TemplateField.FieldType = "ARCHIVO";
                        break;

                }

                TemplateField.Width = Convert.ToInt32(TemplateFieldArr[6]);

                // A length of "0" leaves Length at its default instead of storing zero.
                if (TemplateFieldArr[7] != "0")
                    TemplateField.Length = Convert.ToInt32(TemplateFieldArr[7]);

                // Only the exact text "Si" counts as true here and in the flags below; "No", "si"
                // or an empty column all give false.
                TemplateField.isMandatory = TemplateFieldArr[8] == "Si";

                // A base field of "0" means none, so BaseField is left at its default.
                if (TemplateFieldArr[9] != "0")
                    TemplateField.BaseField = Convert.ToInt32(TemplateFieldArr[9]);

                TemplateField.Hide = TemplateFieldArr[10] == "Si";

                TemplateField.MultiLine = TemplateFieldArr[11] == "Si";

                TemplateField.Read_Only = TemplateFieldArr[12] == "Si";

                TemplateField.IsEmail = TemplateFieldArr[13] == "Si";

                TemplateField.DefaultValue = TemplateFieldArr[14];

                // Only "E" (header) and "D" (detail) set SectionType; any other value leaves it at
                // its default. Every row above uses "E".
                if (TemplateFieldArr[15] == "E")
                    TemplateField.SectionType = 'E';//HEADER

                if (TemplateFieldArr[15] == "D")
                    TemplateField.SectionType = 'D';//DETAILS

                // Set on every field that is built, whatever its other values.
                TemplateField.ActualizaChecka = true;

                templateFields.Add(TemplateField);
            }

            return templateFields;
        }


        #endregion

        #region [ Vistas por defecto ]

        /// <summary>
        /// Obtiene la plantilla por default del template del centro de descargas o lo crea, lo deja actualizado, obtiene sus campos y los actualiza o crea si no existen
        /// </summary>
        /// <returns>ID del template</returns>
        public int GetOrCreateViewDowloadCenterCFDI()
        {
            // Every GetOrCreateView method below follows the same steps and differs only in the
            // view name and in the field method it calls.
            try
            {
                // ahora, me aseguro que la vista "Default" tenga una configuración actualizada a la plantilla
                CLS_BookInfo BookInfo = new CLS_Book().GetBook(BookName);
                // A view is looked for under its DefaultView name. A ParentTemplate of zero or
                // less is taken to mean no usable view exists, and a fresh template is used
                // instead.
                CLS_Template Template = new CLS_Template(DefaultView_CFDI);
                if (Template.ParentTemplate <= 0)
                    Template = new CLS_Template();

                // The book must already exist. BookInfo is used without a null check, so a missing
                // book surfaces through the catch below.
                Template.BookId = BookInfo.Id;
                // The parent is always reset to the book's current template, so the view follows
                // the book even if its template changed.
                Template.ParentTemplate = BookInfo.TemplateId;
                Template.Version = TemplateVersion;
                // Description is set to the same name used for the lookup above, which lets the
                // next call find this view again.
                Template.Description = DefaultView_CFDI;

                // Fields are rebuilt from code on every call, so the hidden and required flags for
                // this view are always those in GetTemplateFieldsDowloadCenterCFDI.
                Template.Fields = GetTemplateFieldsDowloadCenterCFDI();

                //Reaplico el template
                return Template.Save();
            }
            catch (Exception EX)
            {
                // Only the message of the original exception is carried into the new one.
                throw new Exception(string.Format("GetOrCreateViewDowloadCenterFacturas: {0}", EX.Message));
            }

        }

        /// <summary>
        /// Obtiene la plantilla por default del template del centro de descargas o lo crea, lo deja actualizado, obtiene sus campos y los actualiza o crea si no existen
        /// </summary>
        /// <returns>ID del template</returns>
        public int GetOrCreateViewDowloadCenterMetadatos()
        {
            try
            {
                // ahora, me aseguro que la vista "Default" tenga una configuración actualizada a la plantilla
                CLS_BookInfo BookInfo = new CLS_Book().GetBook(BookName);
                // Same steps as the CFDI view, keyed by DefaultView_Metadatos.
                CLS_Template Template = new CLS_Template(DefaultView_Metadatos);
                if (Template.ParentTemplate <= 0)
                    Template = new CLS_Template();

                Template.BookId = BookInfo.Id;
                Template.ParentTemplate = BookInfo.TemplateId;
                Template.Version = TemplateVersion;
                Template.Description = DefaultView_Metadatos;

                Template.Fields = GetTemplateFieldsDowloadCenterMetadatos();

                //Reaplico el template
                return Template.Save();
            }
            catch (Exception EX)
            {
                throw new Exception(string.Format("GetOrCreateViewDowloadCenterMetadatos: {0}", EX.Message));
            }

        }

        /// <summary>
        /// Obtiene la plantilla por default del template del centro de descargas o lo crea, lo deja actualizado, obtiene sus campos y los actualiza o crea si no existen
        /// </summary>
        /// <returns>ID del template</returns>
        public int GetOrCreateViewDowloadCenterVisoresSAT()
        {
            try
            {
                // ahora, me aseguro que la vista "Default" tenga una configuración actualizada a la plantilla
                CLS_BookInfo BookInfo = new CLS_Book().GetBook(BookName);
                // Same steps as the CFDI view, keyed by DefaultView_Visores.
                CLS_Template Template = new CLS_Template(DefaultView_Visores);
                if (Template.ParentTemplate <= 0)
                    Template = new CLS_Template();

                Template.BookId = BookInfo.Id;
                Template.ParentTemplate = BookInfo.TemplateId;
                Template.Version = TemplateVersion;
                Template.Description = DefaultView_Visores;

                Template.Fields = GetTemplateFieldsDowloadCenterVisoresSAT();

                //Reaplico el template
                return Template.Save();
            }
            catch (Exception EX)
            {
                throw new Exception(string.Format("GetOrCreateViewDowloadCenterVisoresSAT: {0}", EX.Message));
            }

        }

        /// <summary>
        /// Obtiene la plantilla por default del template del centro de descargas o lo crea, lo deja actualizado, obtiene sus campos y los actualiza o crea si no existen
        /// </summary>
        /// <returns>ID del template</returns>
        public int GetOrCreateViewDowloadCenterREPS()
        {
            try
            {
                // ahora, me aseguro que la vista "Default" tenga una configuración actualizada a la plantilla
                CLS_BookInfo BookInfo = new CLS_Book().GetBook(BookName);
                // Same steps as the CFDI view, keyed by DefaultView_REPS.
                CLS_Template Template = new CLS_Template(DefaultView_REPS);
                if (Template.ParentTemplate <= 0)
                    Template = new CLS_Template();

                Template.BookId = BookInfo.Id;
                Template.ParentTemplate = BookInfo.TemplateId;
                Template.Version = TemplateVersion;
                Template.Description = DefaultView_REPS;

                Template.Fields = GetTemplateFieldsDowloadCenterREPS();

                //Reaplico el template
                return Template.Save();
            }
            catch (Exception EX)
            {
                throw new Exception(string.Format("GetOrCreateViewDowloadCenterREPS: {0}", EX.Message));
            }

        }

        /// <summary>
        /// Obtiene la plantilla por default del template del centro de descargas o lo crea, lo deja actualizado, obtiene sus campos y los actualiza o crea si no existen
        /// </summary>
        /// <returns>ID del template</returns>
        public int GetOrCreateViewDowloadCenterRetenciones()
        {
            try
            {
                // ahora, me aseguro que la vista "Default" tenga una configuración actualizada a la plantilla
                CLS_BookInfo BookInfo = new CLS_Book().GetBook(BookName);
                // Same steps as the CFDI view, keyed by DefaultView_Retenciones.
                CLS_Template Template = new CLS_Template(DefaultView_Retenciones);
                if (Template.ParentTemplate <= 0)
                    Template = new CLS_Template();

                Template.BookId = BookInfo.Id;
                Template.ParentTemplate = BookInfo.TemplateId;
                Template.Version = TemplateVersion;
                Template.Description = DefaultView_Retenciones;

                Template.Fields = GetTemplateFieldsDowloadCenterRetenciones();

                //Reaplico el template
                return Template.Save();
            }
            catch (Exception EX)
            {
                throw new Exception(string.Format("GetOrCreateViewDowloadCenterRetenciones: {0}", EX.Message));
            }

        }

        /// <summary>
        /// Obtiene la plantilla por default del template del centro de descargas o lo crea, lo deja actualizado, obtiene sus campos y los actualiza o crea si no existen
        /// </summary>
        /// <returns>ID del template</returns>
        public int GetOrCreateViewDowloadCenterDeclaracionAnual()
        {
            try
            {
                // ahora, me aseguro que la vista "Default" tenga una configuración actualizada a la plantilla
                CLS_BookInfo BookInfo = new CLS_Book().GetBook(BookName);
                // Same steps as the CFDI view, keyed by DefaultView_DeclaracionAnual.
                CLS_Template Template = new CLS_Template(DefaultView_DeclaracionAnual);
                if (Template.ParentTemplate <= 0)
                    Template = new CLS_Template();

                Template.BookId = BookInfo.Id;
                Template.ParentTemplate = BookInfo.TemplateId;
                Template.Version = TemplateVersion;
                Template.Description = DefaultView_DeclaracionAnual;

                Template.Fields = GetTemplateFieldsDowloadCenterDeclaracionAnual();

                //Reaplico el template
                return Template.Save();
            }
            catch (Exception EX)
            {
                throw new Exception(string.Format("GetOrCreateViewDowloadCenterDeclaracionAnual: {0}", EX.Message));
            }

        }

        /// <summary>
        /// Obtiene la plantilla por default del template del centro de descargas o lo crea, lo deja actualizado, obtiene sus campos y los actualiza o crea si no existen
        /// </summary>
        /// <returns>ID del template</returns>
        public int GetOrCreateViewDowloadCenterDeclaracionProvisional()
        {
            try
            {
                // ahora, me aseguro que la vista "Default" tenga una configuración actualizada a la plantilla
                CLS_BookInfo BookInfo = new CLS_Book().GetBook(BookName);
                // Same steps as the CFDI view, keyed by DefaultView_DeclaracionProvisional.
                CLS_Template Template = new CLS_Template(DefaultView_DeclaracionProvisional);
                if (Template.ParentTemplate <= 0)
                    Template = new CLS_Template();

                Template.BookId = BookInfo.Id;
                Template.ParentTemplate = BookInfo.TemplateId;
                Template.Version = TemplateVersion;
                Template.Description = DefaultView_DeclaracionProvisional;

                Template.Fields = GetTemplateFieldsDowloadCenterDeclaracionProvisional();

                //Reaplico el template
                return Template.Save();
            }
            catch (Exception EX)
            {
                throw new Exception(string.Format("GetOrCreateViewDowloadCenterDeclaracionProvisional: {0}", EX.Message));
            }

        }

        /// <summary>
        /// Obtiene la plantilla por default del template del centro de descargas o lo crea, lo deja actualizado, obtiene sus campos y los actualiza o crea si no existen
        /// </summary>
        /// <returns>ID del template</returns>
        public int GetOrCreateViewDowloadCenterDeclaracionMensual()
        {
            try
            {
                // ahora, me aseguro que la vista "Default" tenga una configuración actualizada a la plantilla
                CLS_BookInfo BookInfo = new CLS_Book().GetBook(BookName);
                // Same steps as the CFDI view, keyed by DefaultView_DeclaracionMensual.
                CLS_Template Template = new CLS_Template(DefaultView_DeclaracionMensual);
                if (Template.ParentTemplate <= 0)
                    Template = new CLS_Template();

                Template.BookId = BookInfo.Id;
                Template.ParentTemplate = BookInfo.TemplateId;
                Template.Version = TemplateVersion;
                Template.Description = DefaultView_DeclaracionMensual;

                Template.Fields = GetTemplateFieldsDowloadCenterDeclaracionMensual();

                //Reaplico el template
                return Template.Save();
            }
            catch (Exception EX)
            {
                throw new Exception(string.Format("GetOrCreateViewDowloadCenterDeclaracionMensual: {0}", EX.Message));
            }

        }

        /// <summary>
        /// Obtiene la plantilla por default del template del centro de descargas o lo crea, lo deja actualizado, obtiene sus campos y los actualiza o crea si no existen
        /// </summary>
        /// <returns>ID del template</returns>
        public int GetOrCreateViewDowloadCenterDeclaracionRIF()
        {
            try
            {
                // ahora, me aseguro que la vista "Default" tenga una configuración actualizada a la plantilla
                CLS_BookInfo BookInfo = new CLS_Book().GetBook(BookName);
                // Same steps as the CFDI view, keyed by DefaultView_DeclaracionRIF.
                CLS_Template Template = new CLS_Template(DefaultView_DeclaracionRIF);
                if (Template.ParentTemplate <= 0)
                    Template = new CLS_Template();

                Template.BookId = BookInfo.Id;
                Template.ParentTemplate = BookInfo.TemplateId;
                Template.Version = TemplateVersion;
                Template.Description = DefaultView_DeclaracionRIF;

                Template.Fields = GetTemplateFieldsDowloadCenterDeclaracionRIF();

                //Reaplico el template
                return Template.Save();
            }
            catch (Exception EX)
            {
                throw new Exception(string.Format("GetOrCreateViewDowloadCenterDeclaracionRIF: {0}", EX.Message));
            }

        }

        /// <summary>
        /// Obtiene la plantilla por default del template del centro de descargas o lo crea, lo deja actualizado, obtiene sus campos y los actualiza o crea si no existen
        /// </summary>
        /// <returns>ID del template</returns>
        public int GetOrCreateViewDowloadCenterDevoluciones()
        {
            try
            {
                // ahora, me aseguro que la vista "Default" tenga una configuración actualizada a la plantilla
                CLS_BookInfo BookInfo = new CLS_Book().GetBook(BookName);
                // Same steps as the CFDI view, keyed by DefaultView_Devoluciones.
                CLS_Template Template = new CLS_Template(DefaultView_Devoluciones);
                if (Template.ParentTemplate <= 0)
                    Template = new CLS_Template();

                Template.BookId = BookInfo.Id;
                Template.ParentTemplate = BookInfo.TemplateId;
                Template.Version = TemplateVersion;
                Template.Description = DefaultView_Devoluciones;

                Template.Fields = GetTemplateFieldsDowloadCenterDevoluciones();

                //Reaplico el template
                return Template.Save();
            }
            catch (Exception EX)
            {
                throw new Exception(string.Format("GetOrCreateViewDowloadCenterDevoluciones: {0}", EX.Message));
            }

        }

        /// <summary>
        /// Obtiene la plantilla por default del template del centro de descargas o lo crea, lo deja actualizado, obtiene sus campos y los actualiza o crea si no existen
        /// </summary>
        /// <returns>ID del template</returns>
        public int GetOrCreateViewDowloadCenterContabilidadElectronica()
        {
            try
            {
                // ahora, me aseguro que la vista "Default" tenga una configuración actualizada a la plantilla
                CLS_BookInfo BookInfo = new CLS_Book().GetBook(BookName);
                // Same steps as the CFDI view, keyed by DefaultView_ContabilidadElectronica.
                CLS_Template Template = new CLS_Template(DefaultView_ContabilidadElectronica);
                if (Template.ParentTemplate <= 0)
                    Template = new CLS_Template();

                Template.BookId = BookInfo.Id;
                Template.ParentTemplate = BookInfo.TemplateId;
                Template.Version = TemplateVersion;
                Template.Description = DefaultView_ContabilidadElectronica;

                Template.Fields = GetTemplateFieldsDowloadCenterContabilidadElectronica();

                //Reaplico el template
                return Template.Save();
            }
            catch (Exception EX)
            {
                throw new Exception(string.Format("GetOrCreateViewDowloadCenterContabilidadElectronica: {0}", EX.Message));
            }

        }

        /// <summary>
        /// Obtiene la plantilla por default del template del centro de descargas o lo crea, lo deja actualizado, obtiene sus campos y los actualiza o crea si no existen
        /// </summary>
        /// <returns>ID del template</returns>
        public int GetOrCreateViewDowloadCenterIngresos()
        {
            try
            {
                // ahora, me aseguro que la vista "Default" tenga una configuración actualizada a la plantilla
                CLS_BookInfo BookInfo = new CLS_Book().GetBook(BookName);
                // Same steps as the CFDI view, keyed by DefaultView_Ingresos.
                CLS_Template Template = new CLS_Template(DefaultView_Ingresos);
                if (Template.ParentTemplate <= 0)
                    Template = new CLS_Template();

                Template.BookId = BookInfo.Id;
                Template.ParentTemplate = BookInfo.TemplateId;
                Template.Version = TemplateVersion;
                Template.Description = DefaultView_Ingresos;

                Template.Fields = GetTemplateFieldsDowloadCenterIngresos();

                //Reaplico el template
                return Template.Save();
            }
            catch (Exception EX)
            {
                throw new Exception(string.Format("GetOrCreateViewDowloadCenterIngresos: {0}", EX.Message));
            }

        }

        /// <summary>
        /// Obtiene la plantilla por default del template del centro de descargas o lo crea, lo deja actualizado, obtiene sus campos y los actualiza o crea si no existen
        /// </summary>
        /// <returns>ID del template</returns>
        public int GetOrCreateViewDowloadCenterEgresos()
        {
            try
            {
                // ahora, me aseguro que la vista "Default" tenga una configuración actualizada a la plantilla
                CLS_BookInfo BookInfo = new CLS_Book().GetBook(BookName);
                // Same steps as the CFDI view, keyed by DefaultView_Egresos.
                CLS_Template Template = new CLS_Template(DefaultView_Egresos);
                if (Template.ParentTemplate <= 0)
                    Template = new CLS_Template();

                Template.BookId = BookInfo.Id;
                Template.ParentTemplate = BookInfo.TemplateId;
                Template.Version = TemplateVersion;
                Template.Description = DefaultView_Egresos;

                Template.Fields = GetTemplateFieldsDowloadCenterEgresos();

                //Reaplico el template
                return Template.Save();
            }
            catch (Exception EX)
            {
                throw new Exception(string.Format("GetOrCreateViewDowloadCenterEgresos: {0}", EX.Message));
            }

        }

        /// <summary>
        /// Obtiene la plantilla por default del template del centro de descargas o lo crea, lo deja actualizado, obtiene sus campos y los actualiza o crea si no existen
        /// </summary>
        /// <returns>ID del template</returns>
        public int GetOrCreateViewDowloadCenterPagos()
        {
            try
            {
                // ahora, me aseguro que la vista "Default" tenga una configuración actualizada a la plantilla
                CLS_BookInfo BookInfo = new CLS_Book().GetBook(BookName);
                // Same steps as the CFDI view, keyed by DefaultView_Pagos.
                CLS_Template Template = new CLS_Template(DefaultView_Pagos);
                if (Template.ParentTemplate <= 0)
                    Template = new CLS_Template();

                Template.BookId = BookInfo.Id;
                Template.ParentTemplate = BookInfo.TemplateId;
                Template.Version = TemplateVersion;
                Template.Description = DefaultView_Pagos;

                Template.Fields = GetTemplateFieldsDowloadCenterPagos();

                //Reaplico el template
                return Template.Save();
            }
            catch (Exception EX)
            {
                throw new Exception(string.Format("GetOrCreateViewDowloadCenterPagos: {0}", EX.Message));
            }

        }


        /// <summary>
        /// Obtiene la plantilla por default del centro de descargas o la crea, la deja actualizada, obtiene sus campos y los actualiza o los crea si no existen
        /// </summary>
        /// <returns>ID del template</returns>
        public int GetOrCreateViewDowloadCenterSituacionFiscal()
        {
            try
            {
                // ahora, me aseguro que la vista "Default" tenga una configuración actualizada a la plantilla
                CLS_BookInfo BookInfo = new CLS_Book().GetBook(BookName);
                // Same steps as the CFDI view, keyed by DefaultView_SituacionFiscal.
                CLS_Template Template = new CLS_Template(DefaultView_SituacionFiscal);
                if (Template.ParentTemplate <= 0)
                    Template = new CLS_Template();

                Template.BookId = BookInfo.Id;
                Template.ParentTemplate = BookInfo.TemplateId;
                Template.Version = TemplateVersion;
                Template.Description = DefaultView_SituacionFiscal;

                Template.Fields = GetTemplateFieldsDowloadCenterSituacionFiscal();

                //Reaplico el template
                return Template.Save();
            }
            catch (Exception EX)
            {
                throw new Exception(string.Format("GetOrCreateViewDowloadCenterSituacionFiscal: {0}", EX.Message));
            }

        }


        /// <summary>
        /// Obtiene la plantilla por default del template del centro de descargas o lo crea, lo deja actualizado, obtiene sus campos y los actualiza o crea si no existen
        /// </summary>
        /// <returns>ID del template</returns>
        public int GetOrCreateViewDowloadCenterOpinionDeCumplimiento()
        {
            try
            {
                // ahora, me aseguro que la vista "Default" tenga una configuración actualizada a la plantilla
                CLS_BookInfo BookInfo = new CLS_Book().GetBook(BookName);
                // Same steps as the CFDI view, keyed by DefaultView_OpinionDeCumplimiento.
                CLS_Template Template = new CLS_Template(DefaultView_OpinionDeCumplimiento);
                if (Template.ParentTemplate <= 0)
                    Template = new CLS_Template();

                Template.BookId = BookInfo.Id;
                Template.ParentTemplate = BookInfo.TemplateId;
                Template.Version = TemplateVersion;
                Template.Description = DefaultView_OpinionDeCumplimiento;

                Template.Fields = GetTemplateFieldsDowloadCenterOpinionDeCumplimiento();

                //Reaplico el template
                return Template.Save();
            }
            catch (Exception EX)
            {
                throw new Exception(string.Format("GetOrCreateViewDowloadCenterFacturas: {0}", EX.Message));
            }

        }

        /// <summary>
        /// Obtiene la plantilla por default del centro de descargas o la crea, la deja actualizada, obtiene sus campos y los actualiza o los crea si no existen
        /// </summary>
        /// <returns>ID del template</returns>
        public int GetOrCreateViewDowloadCenterAcuseDeCancelacion()
        {
            try
            {
                // ahora, me aseguro que la vista "Default" tenga una configuración actualizada a la plantilla
                CLS_BookInfo BookInfo = new CLS_Book().GetBook(BookName);
                // Same steps as the CFDI view, keyed by DefaultView_AcuseDeCancelacion.
                CLS_Template Template = new CLS_Template(DefaultView_AcuseDeCancelacion);
                if (Template.ParentTemplate <= 0)
                    Template = new CLS_Template();

                Template.BookId = BookInfo.Id;
                Template.ParentTemplate = BookInfo.TemplateId;
                Template.Version = TemplateVersion;
                Template.Description = DefaultView_AcuseDeCancelacion;

                Template.Fields = GetTemplateFieldsDowloadCenterAcuseDeCancelacion();

                //Reaplico el template
                return Template.Save();
            }
            catch (Exception EX)
            {
                throw new Exception(string.Format("GetOrCreateViewDowloadCenterAcuseDeCancelacion: {0}", EX.Message));
            }

        }

        #endregion

        #region [ Campos de los templates por defecto ]

        /// <summary>
        /// Obtiene los campos del tempalte por defecto
        /// </summary>
        /// <returns>Lista de campos del template por defecto</returns>
        private CLS_Template_Field_Collection GetTemplateFieldsDowloadCenterCFDI()
        {
            // Each field method starts from the full list, where every field is visible and
            // mandatory. A listed name is hidden and made optional; any field not listed stays
            // visible and required. For CFDI that leaves only FechaInicial and FechaFinal.
            CLS_Template_Field_Collection FieldCollection = GetTemplateFieldCollection();

            foreach (CLS_Template_Fields Field in FieldCollection)
            {
                // Names are compared exactly. A field added to the base list shows and is required
                // in this view unless its name is added here.
                switch (Field.FieldName)
                {
                    case "IdDocumentoProgramado":
                    case "TipoComprobante": //f1
                    case "Estatus":
                    case "NumeroControl":
                    case "FolioAviso":
                    case "Ejercicio":
                    case "MesInicio":
                    case "MesFinal":
                    case "Motivo":
                    case "TipoArchivo":
                    case "ConsultaFactura":
                    case "Periodicidad":
                    case "Periodo":
                    case "TipoSolicitud":
                    case "MostrarSolicitud":
                    case "TipoDocumento":
                    case "TipoComplemento":
                        Field.Hide = true; Field.isMandatory = false; break;
                    default: break;
                }
            }

            return FieldCollection;
        }

        /// <summary>
        /// Obtiene los campos del tempalte por defecto
        /// </summary>
        /// <returns>Lista de campos del template por defecto</returns>
        private CLS_Template_Field_Collection GetTemplateFieldsDowloadCenterMetadatos()
        {
            // Same rule as the CFDI view, which leaves only FechaInicial and FechaFinal visible
            // and required.
            CLS_Template_Field_Collection FieldCollection = GetTemplateFieldCollection();

            foreach (CLS_Template_Fields Field in FieldCollection)
            {
                switch (Field.FieldName)
                {
                    case "IdDocumentoProgramado":
                    case "TipoComprobante": //f1
                    case "Estatus":
                    case "NumeroControl":
                    case "FolioAviso":
                    case "Ejercicio":
                    case "MesInicio":
                    case "MesFinal":
                    case "Motivo":
                    case "TipoArchivo":
                    case "ConsultaFactura":
                    case "Periodicidad":
                    case "Periodo":
                    case "TipoSolicitud":
                    case "MostrarSolicitud":
                    case "TipoDocumento":
                    case "TipoComplemento":
                        Field.Hide = true; Field.isMandatory = false; break;
                    default: break;
                }
            }

            return FieldCollection;
        }

        /// <summary>
        /// Obtiene los campos del tempalte por defecto
        /// </summary>
        /// <returns>Lista de campos del template por defecto</returns>
        private CLS_Template_Field_Collection GetTemplateFieldsDowloadCenterVisoresSAT()
        {
            // Here the dates are hidden as well, so Ejercicio is the only field left visible and
            // required.
            CLS_Template_Field_Collection FieldCollection = GetTemplateFieldCollection();

            foreach (CLS_Template_Fields Field in FieldCollection)
            {
                switch (Field.FieldName)
                {
                    case "FechaInicial": //f1 
                    case "FechaFinal": 
                    case "IdDocumentoProgramado":
                    case "TipoComprobante": 
                    case "Estatus":
                    case "NumeroControl":
                    case "FolioAviso":
                    case "MesInicio":
                    case "MesFinal":
                    case "Motivo":
                    case "TipoArchivo":
                    case "ConsultaFactura":
                    case "Periodicidad":
                    case "Periodo":
                    case "TipoSolicitud":
                    case "MostrarSolicitud":
                    case "TipoDocumento":
                    case "TipoComplemento":
                        Field.Hide = true; Field.isMandatory = false; break;
                    default: break;
                }
            }

            return FieldCollection;
        }

        /// <summary>
        /// Obtiene los campos del template por defecto
        /// </summary>
        /// <returns>Lista de campos del template por defecto</returns>
        private CLS_Template_Field_Collection GetTemplateFieldsDowloadCenterREPS()
        {
            // Visible and required: FechaInicial, FechaFinal, TipoComprobante and Estatus.
            CLS_Template_Field_Collection FieldCollection = GetTemplateFieldCollection();

            foreach (CLS_Template_Fields Field in FieldCollection)
            {
                switch (Field.FieldName)
                {
                    case "IdDocumentoProgramado":
                    case "NumeroControl":
                    case "FolioAviso":
                    case "Ejercicio":
                    case "MesInicio":
                    case "MesFinal":
                    case "Motivo":
                    case "TipoArchivo":
                    case "ConsultaFactura":
                    case "Periodicidad":
                    case "Periodo":
                    case "TipoSolicitud":
                    case "MostrarSolicitud":
                    case "TipoDocumento":
                    case "TipoComplemento":
                        Field.Hide = true; Field.isMandatory = false; break;
                    default: break;
                }
            }

            return FieldCollection;
        }

        /// <summary>
        /// Obtiene los campos del tempalte por defecto
        /// </summary>
        /// <returns>Lista de campos del template por defecto</returns>
        private CLS_Template_Field_Collection GetTemplateFieldsDowloadCenterRetenciones()
        {
            // Hides the same names as the REPS view, so the same four fields stay visible and
            // required.
            CLS_Template_Field_Collection FieldCollection = GetTemplateFieldCollection();

            foreach (CLS_Template_Fields Field in FieldCollection)
            {
                switch (Field.FieldName)
                {
                    case "IdDocumentoProgramado":
                    case "NumeroControl":
                    case "FolioAviso":
                    case "Ejercicio":
                    case "MesInicio":
                    case "MesFinal":
                    case "Motivo":
                    case "TipoArchivo":
                    case "ConsultaFactura":
                    case "Periodicidad":
                    case "Periodo":
                    case "TipoSolicitud":
                    case "MostrarSolicitud":
                    case "TipoDocumento":
                    case "TipoComplemento":
                        Field.Hide = true; Field.isMandatory = false; break;
                    default: break;
                }
            }

            return FieldCollection;
        }

        /// <summary>
        /// Obtiene los campos del lemplate por defecto
        /// </summary>
        /// <returns>Lista de campos del lemplate por defecto</returns>
        private CLS_Template_Field_Collection GetTemplateFieldsDowloadCenterDeclaracionAnual()
        {
            // Visible and required: Ejercicio and TipoDocumento.
            CLS_Template_Field_Collection FieldCollection = GetTemplateFieldCollection();

            foreach (CLS_Template_Fields Field in FieldCollection)
            {
                switch (Field.FieldName)
                {
                    case "FechaInicial": //f1 
                    case "FechaFinal": 
                    case "IdDocumentoProgramado":
                    case "TipoComprobante": 
                    case "Estatus":
                    case "NumeroControl":
                    case "FolioAviso":
                    case "MesInicio":
                    case "MesFinal":
                    case "Motivo":
                    case "TipoArchivo":
                    case "ConsultaFactura":
                    case "Periodicidad":
                    case "Periodo":
                    case "TipoSolicitud":
                    case "MostrarSolicitud":
                    case "TipoComplemento":
                        Field.Hide = true; Field.isMandatory = false; break;
                    default: break;
                }
            }

            return FieldCollection;
        }

        /// <summary>
        /// Obtiene los campos del lemplate por defecto
        /// </summary>
        /// <returns>Lista de campos del lemplate por defecto</returns>
        private CLS_Template_Field_Collection GetTemplateFieldsDowloadCenterDeclaracionProvisional()
        {
            // Visible and required: Ejercicio, Periodo and TipoDocumento.
            CLS_Template_Field_Collection FieldCollection = GetTemplateFieldCollection();

            foreach (CLS_Template_Fields Field in FieldCollection)
            {
                switch (Field.FieldName)
                {
                    case "FechaInicial": //f1 
                    case "FechaFinal":
                    case "IdDocumentoProgramado":
                    case "TipoComprobante": 
                    case "Estatus":
                    case "NumeroControl":
                    case "FolioAviso":
                    case "MesInicio":
                    case "MesFinal":
                    case "Motivo":
                    case "TipoArchivo":
                    case "ConsultaFactura":
                    case "Periodicidad":
                    case "TipoSolicitud":
                    case "MostrarSolicitud":
                    case "TipoComplemento":
                        Field.Hide = true; Field.isMandatory = false; break;
                    default: break;
                }
            }

            return FieldCollection;
        }

        /// <summary>
        /// Obtiene los campos del lemplate por defecto
        /// </summary>
        /// <returns>Lista de campos del lemplate por defecto</returns>
        private CLS_Template_Field_Collection GetTemplateFieldsDowloadCenterDeclaracionMensual()
        {
            // Hides the same names as the provisional view, so Ejercicio, Periodo and
            // TipoDocumento stay visible and required.
            CLS_Template_Field_Collection FieldCollection = GetTemplateFieldCollection();

            foreach (CLS_Template_Fields Field in FieldCollection)
            {
                switch (Field.FieldName)
                {
                    case "FechaInicial": //f1 
                    case "FechaFinal":
                    case "IdDocumentoProgramado":
                    case "TipoComprobante": 
                    case "Estatus":
                    case "NumeroControl":
                    case "FolioAviso":
                    case "MesInicio":
                    case "MesFinal":
                    case "Motivo":
                    case "TipoArchivo":
                    case "ConsultaFactura":
                    case "Periodicidad":
                    case "TipoSolicitud":
                    case "MostrarSolicitud":
                    case "TipoComplemento":
                        Field.Hide = true; Field.isMandatory = false; break;
                    default: break;
                }
            }

            return FieldCollection;
        }

        /// <summary>
        /// Obtiene los campos del lemplate por defecto
        /// </summary>
        /// <returns>Lista de campos del lemplate por defecto</returns>
        private CLS_Template_Field_Collection GetTemplateFieldsDowloadCenterDeclaracionRIF()
        {
            // Visible and required: Ejercicio, Periodicidad and Periodo.
            CLS_Template_Field_Collection FieldCollection = GetTemplateFieldCollection();

            foreach (CLS_Template_Fields Field in FieldCollection)
            {
                switch (Field.FieldName)
                {
                    case "FechaInicial": //f1 
                    case "FechaFinal": 
                    case "IdDocumentoProgramado":
                    case "TipoComprobante": 
                    case "Estatus":
                    case "NumeroControl":
                    case "FolioAviso":
                    case "MesInicio":
                    case "MesFinal":
                    case "Motivo":
                    case "TipoArchivo":
                    case "ConsultaFactura":
                    case "TipoSolicitud":
                    case "MostrarSolicitud":
                    case "TipoDocumento":
                    case "TipoComplemento":
                        Field.Hide = true; Field.isMandatory = false; break;
                    default: break;
                }
            }

            return FieldCollection;
        }

        /// <summary>
        /// Obtiene los campos del lemplate por defecto
        /// </summary>
        /// <returns>Lista de campos del lemplate por defecto</returns>
        private CLS_Template_Field_Collection GetTemplateFieldsDowloadCenterDevoluciones()
        {
            // Visible and required: Estatus, TipoSolicitud and MostrarSolicitud. Ejercicio is
            // hidden in this view.
            CLS_Template_Field_Collection FieldCollection = GetTemplateFieldCollection();

            foreach (CLS_Template_Fields Field in FieldCollection)
            {
                switch (Field.FieldName)
                {
                    case "FechaInicial": //f1 
                    case "FechaFinal": 
                    case "IdDocumentoProgramado":
                    case "TipoComprobante": 
                    case "NumeroControl":
                    case "FolioAviso":
                    case "Ejercicio":
                    case "MesInicio":
                    case "MesFinal":
                    case "Motivo":
                    case "TipoArchivo":
                    case "ConsultaFactura":
                    case "Periodicidad":
                    case "Periodo":
                    case "TipoDocumento":
                    case "TipoComplemento":
                        Field.Hide = true; Field.isMandatory = false; break;
                    default: break;
                }
            }

            return FieldCollection;
        }

        /// <summary>
        /// Obtiene los campos del lemplate por defecto
        /// </summary>
        /// <returns>Lista de campos del lemplate por defecto</returns>
        private CLS_Template_Field_Collection GetTemplateFieldsDowloadCenterContabilidadElectronica()
        {
            // Visible and required: Estatus, Ejercicio, MesInicio, MesFinal, Motivo and
            // TipoArchivo.
            CLS_Template_Field_Collection FieldCollection = GetTemplateFieldCollection();

            foreach (CLS_Template_Fields Field in FieldCollection)
            {
                switch (Field.FieldName)
                {
                    case "FechaInicial": //f1 
                    case "FechaFinal": 
                    case "IdDocumentoProgramado":
                    case "TipoComprobante": 
                    case "NumeroControl":
                    case "FolioAviso":
                    case "ConsultaFactura":
                    case "Periodicidad":
                    case "Periodo":
                    case "TipoSolicitud":
                    case "MostrarSolicitud":
                    case "TipoDocumento":
                    case "TipoComplemento":
                        Field.Hide = true; Field.isMandatory = false; break;
                    default: break;
                }
            }

            return FieldCollection;
        }

        /// <summary>
        /// Obtiene los campos del lemplate por defecto
        /// </summary>
        /// <returns>Lista de campos del lemplate por defecto</returns>
        private CLS_Template_Field_Collection GetTemplateFieldsDowloadCenterIngresos()
        {
            // Visible and required: TipoComprobante, Ejercicio and ConsultaFactura.
            CLS_Template_Field_Collection FieldCollection = GetTemplateFieldCollection();

            foreach (CLS_Template_Fields Field in FieldCollection)
            {
                switch (Field.FieldName)
                {
                    case "FechaInicial": //f1 
                    case "FechaFinal": 
                    case "IdDocumentoProgramado":
                    case "Estatus":
                    case "NumeroControl":
                    case "FolioAviso":
                    case "MesInicio":
                    case "MesFinal":
                    case "Motivo":
                    case "TipoArchivo":
                    case "Periodicidad":
                    case "Periodo":
                    case "TipoSolicitud":
                    case "MostrarSolicitud":
                    case "TipoDocumento":
                    case "TipoComplemento":
                        Field.Hide = true; Field.isMandatory = false; break;
                    default: break;
                }
            }

            return FieldCollection;
        }

        /// <summary>
        /// Obtiene los campos del lemplate por defecto
        /// </summary>
        /// <returns>Lista de campos del lemplate por defecto</returns>
        private CLS_Template_Field_Collection GetTemplateFieldsDowloadCenterEgresos()
        {
            // Hides the same names as the Ingresos view, so TipoComprobante, Ejercicio and
            // ConsultaFactura stay visible and required.
            CLS_Template_Field_Collection FieldCollection = GetTemplateFieldCollection();

            foreach (CLS_Template_Fields Field in FieldCollection)
            {
                switch (Field.FieldName)
                {
                    case "FechaInicial": //f1 
                    case "FechaFinal": 
                    case "IdDocumentoProgramado":
                    case "Estatus":
                    case "NumeroControl":
                    case "FolioAviso":
                    case "MesInicio":
                    case "MesFinal":
                    case "Motivo":
                    case "TipoArchivo":
                    case "Periodicidad":
                    case "Periodo":
                    case "TipoSolicitud":
                    case "MostrarSolicitud":
                    case "TipoDocumento":
                    case "TipoComplemento":
                        Field.Hide = true; Field.isMandatory = false; break;
                    default: break;
                }
            }

            return FieldCollection;
        }

        /// <summary>
        /// Obtiene los campos del lemplate por defecto
        /// </summary>
        /// <returns>Lista de campos del lemplate por defecto</returns>
        private CLS_Template_Field_Collection GetTemplateFieldsDowloadCenterPagos()
        {
            // Hides the same names as the Ingresos view, so the same three fields stay visible and
            // required.
            CLS_Template_Field_Collection FieldCollection = GetTemplateFieldCollection();

            foreach (CLS_Template_Fields Field in FieldCollection)
            {
                switch (Field.FieldName)
                {
                    case "FechaInicial": //f1 
                    case "FechaFinal": 
                    case "IdDocumentoProgramado":
                    case "Estatus":
                    case "NumeroControl":
                    case "FolioAviso":
                    case "MesInicio":
                    case "MesFinal":
                    case "Motivo":
                    case "TipoArchivo":
                    case "Periodicidad":
                    case "Periodo":
                    case "TipoSolicitud":
                    case "MostrarSolicitud":
                    case "TipoDocumento":
                    case "TipoComplemento":
                        Field.Hide = true; Field.isMandatory = false; break;
                    default: break;
                }
            }

            return FieldCollection;
        }

        /// <summary>
        /// Obtiene los campos del lemplate por defecto
        /// </summary>
        /// <returns>Lista de campos del lemplate por defecto</returns>
        private CLS_Template_Field_Collection GetTemplateFieldsDowloadCenterSituacionFiscal()
        {
            // All seventeen base fields are hidden and optional, so this view asks for no input.
            CLS_Template_Field_Collection FieldCollection = GetTemplateFieldCollection();

            foreach (CLS_Template_Fields Field in FieldCollection)
            {
                switch (Field.FieldName)
                {
                    case "FechaInicial": //f1 
                    case "FechaFinal": 
                    case "IdDocumentoProgramado":
                    case "TipoComprobante": 
                    case "Estatus":
                    case "NumeroControl":
                    case "FolioAviso":
                    case "Ejercicio":
                    case "MesInicio":
                    case "MesFinal":
                    case "Motivo":
                    case "TipoArchivo":
                    case "ConsultaFactura":
                    case "Periodicidad":
                    case "Periodo":
                    case "TipoSolicitud":
                    case "MostrarSolicitud":
                    case "TipoDocumento":
                    case "TipoComplemento":
                        Field.Hide = true; Field.isMandatory = false; break;
                    default: break;
                }
            }

            return FieldCollection;
        }

        /// <summary>
        /// Obtiene los campos del lemplate por defecto
        /// </summary>
        /// <returns>Lista de campos del lemplate por defecto</returns>
        private CLS_Template_Field_Collection GetTemplateFieldsDowloadCenterOpinionDeCumplimiento()
        {
            // As with SituacionFiscal, every base field is hidden and optional.
            CLS_Template_Field_Collection FieldCollection = GetTemplateFieldCollection();

            foreach (CLS_Template_Fields Field in FieldCollection)
            {
                switch (Field.FieldName)
                {
                    case "FechaInicial": //f1 
                    case "FechaFinal": 
                    case "IdDocumentoProgramado":
                    case "TipoComprobante": 
                    case "Estatus":
                    case "NumeroControl":
                    case "FolioAviso":
                    case "Ejercicio":
                    case "MesInicio":
                    case "MesFinal":
                    case "Motivo":
                    case "TipoArchivo":
                    case "ConsultaFactura":
                    case "Periodicidad":
                    case "Periodo":
                    case "TipoSolicitud":
                    case "MostrarSolicitud":
                    case "TipoDocumento":
                    case "TipoComplemento":
                        Field.Hide = true; Field.isMandatory = false; break;
                    default: break;
                }
            }

            return FieldCollection;
        }

        /// <summary>
        /// Obtiene los campos del lemplate por defecto
        /// </summary>
        /// <returns>Lista de campos del lemplate por defecto</returns>
        private CLS_Template_Field_Collection GetTemplateFieldsDowloadCenterAcuseDeCancelacion()
        {
            // Visible and required: FechaInicial, FechaFinal, Estatus and TipoComplemento.
            CLS_Template_Field_Collection FieldCollection = GetTemplateFieldCollection();

            foreach (CLS_Template_Fields Field in FieldCollection)
            {
                switch (Field.FieldName)
                {
                    case "IdDocumentoProgramado":
                    case "TipoComprobante": //f1 
                    case "NumeroControl":
                    case "FolioAviso":
                    case "Ejercicio":
                    case "MesInicio":
                    case "MesFinal":
                    case "Motivo":
                    case "TipoArchivo":
                    case "ConsultaFactura":
                    case "Periodicidad":
                    case "Periodo":
                    case "TipoSolicitud":
                    case "MostrarSolicitud":
                    case "TipoDocumento":
                        Field.Hide = true; Field.isMandatory = false; break;
                    default: break;
                }
            }

            return FieldCollection;
        }



        #endregion
    }
}
