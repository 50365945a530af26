/*
 * Manages the ERP payment settings record. It describes the record's book layout for the book
 * framework, passes saves and reads through to CLS_ConfigERP_DAL, and seeds first-run defaults.
 * FillDefaultDatabase is the setup path: it reads the single top record, creates and saves default
 * folder settings when none exists, then calls CreateERPTemplates. CreateERPTemplates builds six
 * HTML e-mail bodies from the company's registered name and creates or refreshes the matching
 * e-mail templates by name. It then links each template's Id into the settings' Plantillas list
 * once and saves the settings again. Most public operations wrap failures in a new Exception,
 * usually putting the method's label before the inner message.
 */
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.ERP;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.ERP;
using System;
using System.Data;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects;
using System.IO;
using System.Collections.Generic;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ERP
{
    /// <summary>
    /// Each instance owns one data-access object and caches no records, so every read goes to the
    /// store again.
    /// </summary>
    public class CLS_ConfigERP_BAL
    {
        #region Constants

        /// <summary>
        /// Written into the template's Version by GetBookStructure, so changing it changes the
        /// version the book framework receives for this layout.
        /// </summary>
        public const string TemplateVersion = "1.0.0.0";
        /// <summary>
        /// Used both as the book's Name and as the template's Description, so the two always match.
        /// </summary>
        public const string BookName = "ConfigERP";

        #endregion Constants

        #region Properties

        /// <summary>
        /// Created once in the constructor and used by every CRUD method; nothing in the class
        /// replaces it.
        /// </summary>
        private CLS_ConfigERP_DAL ConfigERPDAL;

        public string ConnectionString { get; set; }

        #endregion Properties

        #region Constructor

        public CLS_ConfigERP_BAL()
        {
            ConfigERPDAL = new CLS_ConfigERP_DAL();
        }

        #endregion Constructor

        #region Methods

        #region Book Structure

        /// <summary>
        /// Assembles the book definition from a published BookInfo and a template that carries
        /// TemplateVersion and the field list from GetTemplateFields. AssemblyName is passed
        /// unchanged to CLS_BookStructure, together with the literal section name "Book".
        /// </summary>
        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            try
            {
                CLS_BookInfo BookInfo = new CLS_BookInfo()
                {
                    Name = BookName,
                    Description = "Configuraciones Pagos ERP",
                    Status = CLS_BookInfo.eStatus.Published
                };

                CLS_Template Template = new CLS_Template()
                {
                    Version = TemplateVersion,
                    Description = BookName,
                    Fields = GetTemplateFields()
                };

                return new CLS_BookStructure(AssemblyName, BookInfo, "Book", Template);
            }
            catch (Exception Ex)
            {
                // Any failure, including one thrown inside GetTemplateFields, surfaces as a plain
                // Exception with a prefixed message, e.g. "GetBookStructure: <inner message>". The
                // inner exception and its type are not kept.
                throw new Exception(string.Format("GetBookStructure: {0}", Ex.Message));
            }
        }

        /// <summary>
        /// Builds the settings form layout. Section E holds the three folder texts, the tolerance
        /// numbers and the two dates; section D holds IdPlantilla, DMinimo and DMaximo. Fields sit
        /// in one column at X 5 and step down 21 units, so field n (from 0) lands at Y = 5 + 21n;
        /// the tenth is at 5 + 21·9 = 194. TabIndex steps by 4, from 0 to 36. A field appended at
        /// the end would keep both sequences at Y 215 and TabIndex 40.
        /// </summary>
        public CLS_Template_Field_Collection GetTemplateFields()
        {
            CLS_Template_Field_Collection Fields = new CLS_Template_Field_Collection();

            // Only the three folder fields set Length, to 4000 characters; the numeric and date
            // fields keep whatever default CLS_Template_Fields gives.
            CLS_Template_Fields Field = new CLS_Template_Fields()
            {
                SectionType = char.Parse("E"),
                FieldType = "TEXTO",
                FieldName = "TxtPath",
                Description = "Directorio de los TXT",
                Coord_X = 5,
                Coord_Y = 5,
                Length = 4000,
                Width = 250,
                TabIndex = 0,
            };
            Fields.Add(Field);

            Field = new CLS_Template_Fields()
            {
                SectionType = char.Parse("E"),
                FieldType = "TEXTO",
                FieldName = "ErroresPath",
                Description = "Directorio para Errores",
                Coord_X = 5,
                Coord_Y = 26,
                Length = 4000,
                Width = 250,
                TabIndex = 4,
            };
            Fields.Add(Field);

            Field = new CLS_Template_Fields()
            {
                SectionType = char.Parse("E"),
                FieldType = "TEXTO",
                FieldName = "ExitososPath",
                Description = "Directorio Importado Exitosamente",
                Length = 4000,
                Width = 250,
                Coord_X = 5,
                Coord_Y = 47,
                TabIndex = 8,
            };
            Fields.Add(Field);

            Field = new CLS_Template_Fields()
            {
                SectionType = char.Parse("D"),
                FieldType = "NUMERO",
                FieldName = "IdPlantilla",
                Description = "Id Plantilla",
                Coord_X = 5,
                Coord_Y = 68,
                Width = 112,
                TabIndex = 12,
            };
            Fields.Add(Field);

            Field = new CLS_Template_Fields()
            {
                SectionType = char.Parse("D"),
                FieldType = "NUMERO",
                FieldName = "DMinimo",
                Description = "Rango Minimo",
                Coord_X = 5,
                Coord_Y = 89,
                Width = 250,
                TabIndex = 16,
            };
            Fields.Add(Field);

            Field = new CLS_Template_Fields()
            {
                SectionType = char.Parse("D"),
                FieldType = "NUMERO",
                FieldName = "DMaximo",
                Description = "Rango Maximo",
                Coord_X = 5,
                Coord_Y = 110,
                Width = 112,
                TabIndex = 20,
            };
            Fields.Add(Field);

            // The tolerances and dates that CLS_ConfigERP_DAL writes and reads in the header and the payments'
            // reconciliation reads (DiferenciaCantidades).
            Fields.Add(new CLS_Template_Fields() { SectionType = 'E', FieldType = "NUMERO", FieldName = "DiferenciaCantidades", Description = "Diferencia en Cantidades", Coord_X = 5, Coord_Y = 131, Width = 112, TabIndex = 24 });
            // The char literal 'E' used in these one-line entries is the same value that
            // char.Parse("E") yields in the entries above.
            Fields.Add(new CLS_Template_Fields() { SectionType = 'E', FieldType = "FECHA", FieldName = "FechaEntradaVigor", Description = "Fecha de Entrada en Vigor", Coord_X = 5, Coord_Y = 152, Width = 112, TabIndex = 28 });
            Fields.Add(new CLS_Template_Fields() { SectionType = 'E', FieldType = "NUMERO", FieldName = "ToleranciaEntregaPendiente", Description = "Tolerancia de Entrega Pendiente", Coord_X = 5, Coord_Y = 173, Width = 112, TabIndex = 32 });
            Fields.Add(new CLS_Template_Fields() { SectionType = 'E', FieldType = "FECHA", FieldName = "FechaInicioValidacion", Description = "Fecha de Inicio de Validación", Coord_X = 5, Coord_Y = 194, Width = 112, TabIndex = 36 });

            // A new collection is built on every call, so a caller can change the returned list
            // without affecting later calls.
            return Fields;
        }

        #endregion Book Structure

        #region CRUD

        /// <summary>
        /// Chooses insert or update from the Id: 0 means a record not yet stored, and any other
        /// value updates that record. It returns whatever the DAL call returns, and
        /// FillDefaultDatabase keeps the Insert result as the new record's Id.
        /// </summary>
        public int Save(CLS_ConfigERPInfo ConfigERPInfo)
        {
            try
            {
                if (ConfigERPInfo != null)
                {
                    if (ConfigERPInfo.Id == 0)
                        return ConfigERPDAL.Insert(ConfigERPInfo);
                    else
                        return ConfigERPDAL.Update(ConfigERPInfo);
                }
                else
                    throw new Exception("No recibí el parámetro correcto para guardar los datos.");
            }
            catch (Exception Ex)
            {
                // The null-argument exception is thrown inside the try, so it is rewrapped too.
                // The caller sees "Save: No recibí el parámetro correcto para guardar los datos."
                throw new Exception(string.Format("Save: {0}", Ex.Message));
            }
        }

        /// <summary>
        /// Reads one record by Id through the DAL; what a missing Id yields is decided there.
        /// </summary>
        public CLS_ConfigERPInfo GetEntityObject(long Id)
        {
            try
            {
                return ConfigERPDAL.GetEntityObject(Id);
            }
            catch (Exception Ex)
            {
                throw new Exception(string.Format("GetEntityObject: {0}", Ex.Message));
            }
        }

        /// <summary>
        /// Returns the DAL's top record. FillDefaultDatabase treats a null result as no settings
        /// stored, while CreateERPTemplates expects a record to exist.
        /// </summary>
        public CLS_ConfigERPInfo GetEntityObjectTopOne()
        {
            try
            {
                return ConfigERPDAL.GetEntityObjectTopOne();
            }
            catch (Exception Ex)
            {
                throw new Exception(string.Format("GetEntityObject: {0}", Ex.Message));
            }
        }

        /// <summary>
        /// Passes a row the caller already holds to the DAL's mapper and returns the resulting
        /// entity.
        /// </summary>
        public CLS_ConfigERPInfo GetEntityObject(DataRow Row)
        {
            try
            {
                return ConfigERPDAL.GetEntityObject(Row);
            }
            catch (Exception Ex)
            {
                throw new Exception(string.Format("GetEntityObject: {0}", Ex.Message));
            }
        }

        #endregion CRUD

        #region Default ERP Info

        /// <summary>
        /// Returns the stored settings when they already have a template list; otherwise, when no
        /// record is stored, creates the default folders and saves new settings, then creates the
        /// e-mail templates.
        /// </summary>
        public CLS_ConfigERPInfo FillDefaultDatabase()
        {
            try
            {
                CLS_ConfigERPInfo ConfigERPInfo = new CLS_ConfigERPInfo();

                // The record is fetched here and fetched again on the next return; only a record
                // that already has a non-null template list counts as set up, so a record without
                // one falls through and gets its templates; a new default record is saved with Id 0
                // only when none is stored.
                ConfigERPInfo = GetEntityObjectTopOne();

                if ((ConfigERPInfo != null) && (ConfigERPInfo.Plantillas != null))
                {
                    return GetEntityObjectTopOne();
                }

                // Reached either with no record or with a record whose Plantillas is null. Only
                // the no-record case creates folders and saves, so an existing record keeps its
                // stored paths.
                if (ConfigERPInfo == null)
                {
                    ConfigERPInfo = new CLS_ConfigERPInfo
                    {
                        TxtPath = Path.Combine(@"", "Pagos ERP", @"Archivos TXT"),
                        ExitososPath = Path.Combine(@"", "Pagos ERP", @"Importados Exitosamente"),
                        ErroresPath = Path.Combine(@"", "Pagos ERP", @"Importados con Errores"),
                    };

                    //Path and the file formats
                    if (!Directory.Exists(ConfigERPInfo.TxtPath)) Directory.CreateDirectory(ConfigERPInfo.TxtPath);

                    // Directory.CreateDirectory also creates missing parent folders, so the shared
                    // "Pagos ERP" parent is made by whichever of these calls runs first.
                    if (!Directory.Exists(ConfigERPInfo.ExitososPath)) Directory.CreateDirectory(ConfigERPInfo.ExitososPath);

                    if (!Directory.Exists(ConfigERPInfo.ErroresPath)) Directory.CreateDirectory(ConfigERPInfo.ErroresPath);

                    // Id is 0 here, so Save inserts. CreateERPTemplates does not use this object;
                    // it reads the stored record again, so the insert must succeed before the next
                    // line runs.
                    ConfigERPInfo.Id = Save(ConfigERPInfo);
                }
                // Runs both for a new record and for a stored record that lacks templates. If no
                // company info exists, CreateERPTemplates returns without linking templates on
                // this run.
                CreateERPTemplates();

                return GetEntityObjectTopOne();
            }
            catch (Exception Ex)
            {
                // Rethrows with only the message text. A failure from CreateERPTemplates therefore
                // reaches the caller as e.g. "CreateERPTemplates:<inner>" with no label from this
                // method.
                throw new Exception(Ex.Message);
            }
        }

        #endregion Default ERP Info

        #region MailTemplate for Robot

        public string GetEmailBodyERPtemplate01(string SucursalCompany)
        {
            System.Text.StringBuilder Email = new System.Text.StringBuilder();
            Email.AppendFormat("<p>A quien corresponda:</p>{0}", Environment.NewLine);
            Email.AppendFormat("<p>Buen día, la empresa <strong><u>{0}</u></strong> emitió un pago con fecha <u><strong>@FechaPago</strong></u> por la cantidad de <u><strong>$ @monto(@letra) </strong></u></p> <p>Según el siguiente detalle: </p>{1}", SucursalCompany, Environment.NewLine);
            Email.AppendFormat("@tabla {0}", Environment.NewLine);
            // This line opens a paragraph that the next line closes, so the two appends must stay
            // together and in this order.
            Email.AppendFormat("<p>Favor de emitir su CFDI Complemento de Pago en un plazo no mayor a 5 d&iacute;as posteriores de la recepci&oacute;n de su pago de acuerdo con el detalle de la tabla anterior. <br/>{0}", Environment.NewLine);
            Email.AppendFormat("El no recibir este documento incumple con las disposiciones en el Art&iacute;culo 29 del C&oacute;digo Fiscal de la Federaci&oacute;n, Reglas 2.7.1.32 y 2.7.1.35, de la Resoluci&oacute;n Miscel&aacute;nea Fiscal para 2017 del Servicio de Administraci&oacute;n Tributaria (SAT).</p>{0}", Environment.NewLine);
            Email.AppendFormat("<p>&nbsp;</p>{0}", Environment.NewLine);
            Email.AppendFormat("<p>Atentamente.</p>{0}", Environment.NewLine);
            Email.AppendFormat("<p><strong><u>{0}</u></strong></p>{1}", SucursalCompany, Environment.NewLine);
            return Email.ToString();
        }

        /// <summary>
        /// Same frame as template 1; only the middle paragraph differs, here asking the recipient
        /// to check amounts that do not match the payment.
        /// </summary>
        public string GetEmailBodyERPtemplate02(string SucursalCompany)
        {
            System.Text.StringBuilder Email = new System.Text.StringBuilder();
            Email.AppendFormat("<p>A quien corresponda:</p>{0}", Environment.NewLine);
            Email.AppendFormat("<p>Buen día, la empresa <strong><u>{0}</u></strong> emitió un pago con fecha <u><strong>@FechaPago</strong></u> por la cantidad de <u><strong>$ @monto(@letra) </strong></u></p> <p>Según el siguiente detalle: </p>{1}", SucursalCompany, Environment.NewLine);
            Email.AppendFormat("@tabla {0}", Environment.NewLine);
            Email.AppendFormat("<p>A pesar de haber recibido el CFDI complemento de pago, la situación que se presenta es que las cantidades no corresponden a las del pago realizado. Por lo que se solicita verificar dicha información.</p>{0}", Environment.NewLine);
            Email.AppendFormat("<p>&nbsp;</p>{0}", Environment.NewLine);
            Email.AppendFormat("<p>Atentamente.</p>{0}", Environment.NewLine);
            Email.AppendFormat("<p><strong><u>{0}</u></strong></p>{1}", SucursalCompany, Environment.NewLine);
            return Email.ToString();
        }

        /// <summary>
        /// Same frame; the middle paragraph reports that the invoice UUIDs do not match the
        /// received payment complement and asks for a check.
        /// </summary>
        public string GetEmailBodyERPtemplate03(string SucursalCompany)
        {
            System.Text.StringBuilder Email = new System.Text.StringBuilder();
            Email.AppendFormat("<p>A quien corresponda:</p>{0}", Environment.NewLine);
            Email.AppendFormat("<p>Buen día, la empresa <strong><u>{0}</u></strong> emitió un pago con fecha <u><strong>@FechaPago</strong></u> por la cantidad de <u><strong>$ @monto(@letra) </strong></u></p> <p>Según el siguiente detalle: </p>{1}", SucursalCompany, Environment.NewLine);
            Email.AppendFormat("@tabla {0}", Environment.NewLine);
            Email.AppendFormat("<p>La situación que se presenta es que los valores con la factura relacionada no son correctos, es decir los UUID no coinciden y con ello no se pueden relacionar la factura con el complemento de pago recibido, por lo que se le solicita verificar dicha información.</p>{0}", Environment.NewLine);
            Email.AppendFormat("<p>&nbsp;</p>{0}", Environment.NewLine);
            Email.AppendFormat("<p>Atentamente.</p>{0}", Environment.NewLine);
            Email.AppendFormat("<p><strong><u>{0}</u></strong></p>{1}", SucursalCompany, Environment.NewLine);
            return Email.ToString();
        }

        /// <summary>
        /// Same frame; the middle paragraph urges sending the payment complement and cites the same
        /// tax provisions as template 1, all in one paragraph.
        /// </summary>
        public string GetEmailBodyERPtemplate04(string SucursalCompany)
        {
            System.Text.StringBuilder Email = new System.Text.StringBuilder();
            Email.AppendFormat("<p>A quien corresponda:</p>{0}", Environment.NewLine);
            Email.AppendFormat("<p>Buen día, la empresa <strong><u>{0}</u></strong> emitió un pago con fecha <u><strong>@FechaPago</strong></u> por la cantidad de <u><strong>$ @monto(@letra) </strong></u></p> <p>Según el siguiente detalle: </p>{1}", SucursalCompany, Environment.NewLine);
            Email.AppendFormat("@tabla {0}", Environment.NewLine);
            Email.AppendFormat("<p>Es entonces que se le exhorta a realizar el envío del CFDI Complemento de Pago a la brevedad, ya que de no recibir este documento incumple con las disposiciones en el Art&iacute;culo 29 del C&oacute;digo Fiscal de la Federaci&oacute;n, Reglas 2.7.1.32 y 2.7.1.35, de la Resoluci&oacute;n Miscel&aacute;nea Fiscal para 2017 del Servicio de Administraci&oacute;n Tributaria (SAT).</p>{0}", Environment.NewLine);
            Email.AppendFormat("<p>&nbsp;</p>{0}", Environment.NewLine);
            Email.AppendFormat("<p>Atentamente.</p>{0}", Environment.NewLine);
            Email.AppendFormat("<p><strong><u>{0}</u></strong></p>{1}", SucursalCompany, Environment.NewLine);
            return Email.ToString();
        }

        /// <summary>
        /// Same frame and issue as template 2 (amounts do not match), worded as a request to act
        /// promptly.
        /// </summary>
        public string GetEmailBodyERPtemplate05(string SucursalCompany)
        {
            System.Text.StringBuilder Email = new System.Text.StringBuilder();
            Email.AppendFormat("<p>A quien corresponda:</p>{0}", Environment.NewLine);
            Email.AppendFormat("<p>Buen día, la empresa <strong><u>{0}</u></strong> emitió un pago con fecha <u><strong>@FechaPago</strong></u> por la cantidad de <u><strong>$ @monto(@letra) </strong></u></p> <p>Según el siguiente detalle: </p>{1}", SucursalCompany, Environment.NewLine);
            Email.AppendFormat("@tabla {0}", Environment.NewLine);
            Email.AppendFormat("<p>A pesar de haber recibido el CFDI complemento de pago, la situación que se presenta es que las cantidades no corresponden a las del pago realizado. Por lo que se exhorta tomar las acciones necesarias a la brevedad para dicha situación.</p>{0}", Environment.NewLine);
            Email.AppendFormat("<p>&nbsp;</p>{0}", Environment.NewLine);
            Email.AppendFormat("<p>Atentamente.</p>{0}", Environment.NewLine);
            Email.AppendFormat("<p><strong><u>{0}</u></strong></p>{1}", SucursalCompany, Environment.NewLine);
            return Email.ToString();
        }

        /// <summary>
        /// Same frame and issue as template 3 (UUIDs do not match), worded as a request to correct
        /// it promptly.
        /// </summary>
        public string GetEmailBodyERPtemplate06(string SucursalCompany)
        {
            System.Text.StringBuilder Email = new System.Text.StringBuilder();
            Email.AppendFormat("<p>A quien corresponda:</p>{0}", Environment.NewLine);
            Email.AppendFormat("<p>Buen día, la empresa <strong><u>{0}</u></strong> emitió un pago con fecha <u><strong>@FechaPago</strong></u> por la cantidad de <u><strong>$ @monto(@letra) </strong></u></p> <p>Según el siguiente detalle: </p>{1}", SucursalCompany, Environment.NewLine);
            Email.AppendFormat("@tabla {0}", Environment.NewLine);
            Email.AppendFormat("<p>La situación que se presenta es que los valores con la factura relacionada no son correctos, es decir los UUID no coinciden y con ello no se pueden relacionar la factura con el complemento de pago recibido. Es entonces que se le pide corregir a la brevedad dicha situación.</p>{0}", Environment.NewLine);
            Email.AppendFormat("<p>&nbsp;</p>{0}", Environment.NewLine);
            Email.AppendFormat("<p>Atentamente.</p>{0}", Environment.NewLine);
            Email.AppendFormat("<p><strong><u>{0}</u></strong></p>{1}", SucursalCompany, Environment.NewLine);
            return Email.ToString();
        }

        /// <summary>
        /// Creates or refreshes the six templates named "Plantilla ERP 1" to "Plantilla ERP 6" and
        /// links each to the settings record. Running it again adds no duplicate links, because a
        /// template's Id is added only when absent, but it does overwrite the sender and body of
        /// existing templates. It needs a stored settings record: if GetEntityObjectTopOne returns
        /// null, reading Plantillas throws, and the error comes back as "CreateERPTemplates:...".
        /// </summary>
        public void CreateERPTemplates()
        {
            try
            {
                //consuta la info de la empresa

                string CompaniaNombre = string.Empty;

                CLS_CompaniaBAL CompaniaBAL = new CLS_CompaniaBAL();
                CLS_CompaniaInfo CompaniaInfo = new CLS_CompaniaInfo();
                CompaniaInfo = CompaniaBAL.GetCompaniaInfo();

                // Without company info the method returns normally, having created and saved
                // nothing.
                if (CompaniaInfo == null)
                    return;
                else
                    CompaniaNombre = CompaniaInfo.RazonSocial;

                CLS_EmailTemplate EmailTemplate = new CLS_EmailTemplate();
                CLS_EmailTemplateInfo emailtemplate = new CLS_EmailTemplateInfo();

                //config ESTUDER
                CLS_EstuderConfigurationInfo ConfigurationInfo = new CLS_EstuderConfigurationInfo();
                CLS_ClientConfiguration ConfigurationBAL = new CLS_ClientConfiguration();

                // Loaded after the company check, so the settings record is read only when
                // templates will be built.
                CLS_ConfigERPInfo ConfigERPInfo = GetEntityObjectTopOne();

                // A missing list is replaced by an empty one so that the Find and Add steps below
                // work; the final Save stores the new list.
                if (ConfigERPInfo.Plantillas == null)
                    ConfigERPInfo.Plantillas = new List<CLS_ConfigPlantillaInfo>();

                Int32 IdPlantilla = 0;

                #region Plantilla1

                ConfigurationInfo = ConfigurationBAL.GetConfig();
                // Lookup is by Name, which serves as the template's key across runs. Renaming a
                // template here would create a new one while the old Id stays in Plantillas, since
                // links are never removed.
                emailtemplate = EmailTemplate.GetEmailTemplate("Plantilla ERP 1");
                //si no existe la plantilla la crea, y si existe, actualiza el remitente y el cuerpo
                if (emailtemplate == null)
                {
                    emailtemplate = new CLS_EmailTemplateInfo();
                    emailtemplate.Name = "Plantilla ERP 1";
                    emailtemplate.DisplayName = "Solicitud de Pago";
                    emailtemplate.Body = GetEmailBodyERPtemplate01(CompaniaNombre);
                    emailtemplate.EmailSender = "avisos@remitente.example";
                    emailtemplate.Subject = "Solicitud CFDI Complemento de Pago";
                }
                else
                {
                    // An existing template keeps its DisplayName and Subject; only sender and body
                    // are rewritten, so a changed company name reaches the body on the next run.
                    emailtemplate.EmailSender = "avisos@remitente.example";
                    emailtemplate.Body = GetEmailBodyERPtemplate01(CompaniaNombre);
                }

                EmailTemplate.Save(emailtemplate);
                // The Id is read back by name after saving because Save's result is not used here,
                // which also yields the Id of a newly inserted template. If that lookup returns
                // null, this line throws.
                IdPlantilla = EmailTemplate.GetEmailTemplate(emailtemplate.Name).Id;

                //se agrega al object de configuracion el id de la plantilla

                if (ConfigERPInfo.Plantillas.Find(x => x.IdPlantilla == IdPlantilla) == null)
                {
                    // Links are matched on IdPlantilla only, so a link whose day limits were
                    // edited later stays as stored.
                    CLS_ConfigPlantillaInfo Plantilla = new CLS_ConfigPlantillaInfo();
                    Plantilla.IdPlantilla = IdPlantilla;
                    // New links for templates 1 to 3 start with DiasMinimo and DiasMaximo both 0.
                    Plantilla.DiasMaximo = 0;
                    Plantilla.DiasMinimo = 0;
                    ConfigERPInfo.Plantillas.Add(Plantilla);
                }

                #endregion Plantilla1

                #region Plantilla2

                // Blocks 2 to 6 repeat block 1's steps, each with its own Name, display name,
                // subject and body builder.
                emailtemplate = EmailTemplate.GetEmailTemplate("Plantilla ERP 2");
                //si no existe la plantilla la crea, y si existe, actualiza el remitente y el cuerpo
                if (emailtemplate == null)
                {
                    emailtemplate = new CLS_EmailTemplateInfo();
                    emailtemplate.Name = "Plantilla ERP 2";
                    emailtemplate.DisplayName = "Solicitud de Reenvio por Cantidades Erroneas";
                    emailtemplate.Body = GetEmailBodyERPtemplate02(CompaniaNombre);
                    emailtemplate.EmailSender = "avisos@remitente.example";
                    emailtemplate.Subject = "Revisión de CFDI Complemento de Pago";
                }
                else
                {
                    emailtemplate.EmailSender = "avisos@remitente.example";
                    emailtemplate.Body = GetEmailBodyERPtemplate02(CompaniaNombre);
                }

                EmailTemplate.Save(emailtemplate);

                IdPlantilla = EmailTemplate.GetEmailTemplate(emailtemplate.Name).Id;

                if (ConfigERPInfo.Plantillas.Find(x => x.IdPlantilla == IdPlantilla) == null)
                {
                    CLS_ConfigPlantillaInfo Plantilla = new CLS_ConfigPlantillaInfo();
                    Plantilla.IdPlantilla = IdPlantilla;
                    Plantilla.DiasMaximo = 0;
                    Plantilla.DiasMinimo = 0;
                    ConfigERPInfo.Plantillas.Add(Plantilla);
                }

                #endregion Plantilla2

                #region Plantilla3

                emailtemplate = EmailTemplate.GetEmailTemplate("Plantilla ERP 3");
                //si no existe la plantilla la crea, y si existe, actualiza el remitente y el cuerpo
                if (emailtemplate == null)
                {
                    emailtemplate = new CLS_EmailTemplateInfo();
                    emailtemplate.Name = "Plantilla ERP 3";
                    emailtemplate.DisplayName = "Solicitud de Complemento Falta Factura";
                    emailtemplate.Body = GetEmailBodyERPtemplate03(CompaniaNombre);
                    emailtemplate.EmailSender = "avisos@remitente.example";
                    // string.Format with a single {0} yields the subject text unchanged.
                    emailtemplate.Subject = string.Format("{0}", "Revisión de CFDI Complemento de Pago");
                }
                else
                {
                    emailtemplate.EmailSender = "avisos@remitente.example";
                    emailtemplate.Body = GetEmailBodyERPtemplate03(CompaniaNombre);
                }

                EmailTemplate.Save(emailtemplate);

                IdPlantilla = EmailTemplate.GetEmailTemplate(emailtemplate.Name).Id;

                if (ConfigERPInfo.Plantillas.Find(x => x.IdPlantilla == IdPlantilla) == null)
                {
                    CLS_ConfigPlantillaInfo Plantilla = new CLS_ConfigPlantillaInfo();
                    Plantilla.IdPlantilla = IdPlantilla;
                    Plantilla.DiasMaximo = 0;
                    Plantilla.DiasMinimo = 0;
                    ConfigERPInfo.Plantillas.Add(Plantilla);
                }

                #endregion Plantilla3

                #region Plantilla4

                emailtemplate = EmailTemplate.GetEmailTemplate("Plantilla ERP 4");
                //si no existe la plantilla la crea, y si existe, actualiza el remitente y el cuerpo
                if (emailtemplate == null)
                {
                    emailtemplate = new CLS_EmailTemplateInfo();
                    emailtemplate.Name = "Plantilla ERP 4";
                    emailtemplate.DisplayName = "Solicitud de Complemento";
                    emailtemplate.Body = GetEmailBodyERPtemplate04(CompaniaNombre);
                    emailtemplate.EmailSender = "avisos@remitente.example";
                    emailtemplate.Subject = string.Format("{0}", "Solicitud CFDI Complemento de Pago");

                }
                else
                {
                    emailtemplate.EmailSender = "avisos@remitente.example";
                    emailtemplate.Body = GetEmailBodyERPtemplate04(CompaniaNombre);
                }

                EmailTemplate.Save(emailtemplate);

                IdPlantilla = EmailTemplate.GetEmailTemplate(emailtemplate.Name).Id;

                if (ConfigERPInfo.Plantillas.Find(x => x.IdPlantilla == IdPlantilla) == null)
                {
                    CLS_ConfigPlantillaInfo Plantilla = new CLS_ConfigPlantillaInfo();
                    Plantilla.IdPlantilla = IdPlantilla;
                    Plantilla.DiasMaximo = 0;
                    // DiasMinimo is 4 here and in blocks 5 and 6, unlike 0 in blocks 1 to 3;
                    // DiasMaximo is 0 in every block.
                    Plantilla.DiasMinimo = 4;
                    ConfigERPInfo.Plantillas.Add(Plantilla);
                }

                #endregion Plantilla4

                #region Plantilla5

                emailtemplate = EmailTemplate.GetEmailTemplate("Plantilla ERP 5");
                //si no existe la plantilla la crea, y si existe, actualiza el remitente y el cuerpo
                if (emailtemplate == null)
                {
                    emailtemplate = new CLS_EmailTemplateInfo();
                    emailtemplate.Name = "Plantilla ERP 5";
                    // Shares its display name with template 2 and its subject with templates 2, 3
                    // and 6; only the Name keeps them apart.
                    emailtemplate.DisplayName = "Solicitud de Reenvio por Cantidades Erroneas";
                    emailtemplate.Body = GetEmailBodyERPtemplate05(CompaniaNombre);
                    emailtemplate.EmailSender = "avisos@remitente.example";
                    emailtemplate.Subject = "Revisión de CFDI Complemento de Pago";

                }
                else
                {
                    emailtemplate.EmailSender = "avisos@remitente.example";
                    emailtemplate.Body = GetEmailBodyERPtemplate05(CompaniaNombre);
                }

                EmailTemplate.Save(emailtemplate);

                IdPlantilla = EmailTemplate.GetEmailTemplate(emailtemplate.Name).Id;

                if (ConfigERPInfo.Plantillas.Find(x => x.IdPlantilla == IdPlantilla) == null)
                {
                    CLS_ConfigPlantillaInfo Plantilla = new CLS_ConfigPlantillaInfo();
                    Plantilla.IdPlantilla = IdPlantilla;
                    Plantilla.DiasMaximo = 0;
                    Plantilla.DiasMinimo = 4;
                    ConfigERPInfo.Plantillas.Add(Plantilla);
                }

                #endregion Plantilla5

                #region Plantilla6

                emailtemplate = EmailTemplate.GetEmailTemplate("Plantilla ERP 6");
                //si no existe la plantilla la crea, y si existe, actualiza el remitente y el cuerpo
                if (emailtemplate == null)
                {
                    emailtemplate = new CLS_EmailTemplateInfo();
                    emailtemplate.Name = "Plantilla ERP 6";
                    // Display name matches template 3; the Name is what tells them apart.
                    emailtemplate.DisplayName = "Solicitud de Complemento Falta Factura";
                    emailtemplate.Body = GetEmailBodyERPtemplate06(CompaniaNombre);
                    emailtemplate.EmailSender = "avisos@remitente.example";
                    emailtemplate.Subject = "Revisión de CFDI Complemento de Pago";
                }
                else
                {
                    emailtemplate.EmailSender = "avisos@remitente.example";
                    emailtemplate.Body = GetEmailBodyERPtemplate06(CompaniaNombre);
                }

                EmailTemplate.Save(emailtemplate);

                IdPlantilla = EmailTemplate.GetEmailTemplate(emailtemplate.Name).Id;

                if (ConfigERPInfo.Plantillas.Find(x => x.IdPlantilla == IdPlantilla) == null)
                {
                    CLS_ConfigPlantillaInfo Plantilla = new CLS_ConfigPlantillaInfo();
                    Plantilla.IdPlantilla = IdPlantilla;
                    Plantilla.DiasMaximo = 0;
                    Plantilla.DiasMinimo = 4;
                    ConfigERPInfo.Plantillas.Add(Plantilla);
                }

                #endregion Plantilla6

                // One save writes all link changes, and because the record has a stored Id, Save
                // takes the update path. An exception in any earlier block skips this save,
                // although the templates saved before it stay stored.
                Save(ConfigERPInfo);
            }
            catch (Exception Ex)
            {
                // Failures come back as "CreateERPTemplates:<inner message>", with no space after
                // the colon, unlike the other labels.
                throw new Exception(string.Format("CreateERPTemplates:{0}", Ex.Message));
            }
        }

        #endregion MailTemplate for Robot

        #endregion Methods
    }
}
