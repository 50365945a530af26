/*
 * Provides the business logic for status records: it forwards get, save and delete calls to a
 * data-access object, describes the status book and its two-field entry template, and loads
 * default catalogue rows from an Excel file. The constructor creates the data-access object, and
 * the ConnectionString property reads and writes that object's value, so the property only works
 * on a constructed instance. Default data is downloaded from a configured URL to a local file, or
 * taken from an embedded resource if the download fails; the file is then read and deleted. The
 * class also supplies a table of code-to-message texts and a fixed list of status ids.
 */
using System;
using System.Collections.Generic;
using System.Data;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.EVRERA.BusinessLayer;
using System.IO;
using SATProcessCore.Properties;
using System.Reflection;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess
{
    public class CLS_EstatusBAL
    {
        public const string BookName = "Estatus";
        /// <summary>
        /// Copied onto the template's Version in GetBookStructure.
        /// </summary>
        string TemplateVersion = "1.0.0.1";

        CLS_EstatusDAL EstatusDAL;
        /// <summary>
        /// Keeps no value of its own; both get and set go straight to the data-access object
        /// created in the constructor.
        /// </summary>
        public string ConnectionString { get { return EstatusDAL.ConnectionString; } set { this.EstatusDAL.ConnectionString = value; } }

        public Dictionary<string, string> DiccionarioCodigos
        {
            // Each read calls CargarDiccionarioCodigos and builds a new dictionary, so callers
            // that look up several codes should keep one copy in a local variable.
            get { return CargarDiccionarioCodigos(); }

        }

        public CLS_EstatusBAL(string ConnectionString = "")
        {
            // The default empty string is passed on to the data layer unchanged; it can be
            // replaced later through ConnectionString.
            this.EstatusDAL = new CLS_EstatusDAL(ConnectionString);
        }


        public CLS_EstatusInfo GetEntityObject(int Id)
        {
            try
            {
                CLS_EstatusInfo EntityObj = EstatusDAL.GetEntityObject(Id);

                // Returns null both when the data layer finds nothing and when the record's Id is
                // zero or negative, so callers need to check only for null.
                if (EntityObj != null && EntityObj.Id > 0)
                {
                    return EntityObj;
                }
                return null;
            }
            catch (Exception ex)
            {

                // Callers receive a plain Exception that carries only the message text; the
                // original exception type and inner exception are not kept.
                throw new Exception(ex.Message);
            }
        }
        public int Save(CLS_EstatusInfo EstatusInfo)
        {
            try
            {
                if (EstatusInfo != null)
                {

                    // Id 0 marks a new record and goes to Insert; any other Id, including a
                    // negative one, goes to Update. The method returns whatever integer the data
                    // layer returns.
                    if (EstatusInfo.Id == 0)
                    {
                        return EstatusDAL.Insert(EstatusInfo);
                    }
                    else
                    {
                        return EstatusDAL.Update(EstatusInfo);
                    }
                }
            }
            catch (Exception ex)
            {

                throw new Exception(ex.Message);

            }
            // Reached only when EstatusInfo is null, in which case the data layer is never called.
            return 0;
        }

        public int Delete(int Id)
        {
            // Not wrapped in try/catch, so data-layer exceptions reach the caller unchanged.
            return EstatusDAL.Delete(Id);
        }

        public DataTable GetDefaultData()
        {
            string ExcelFileName = "Estatus_Default.xlsx";
            // Built by plain concatenation, so the configured base URL must already end with a
            // path separator.
            string ExcelURLFileName = Settings.Default.AuditaNetBookDefaultUrl + ExcelFileName;
            // This single base-directory path is used as the download target, the fallback write
            // target, the read source and the delete target.
            ExcelFileName = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, ExcelFileName);

            // Becomes true only when DownloadFile completes without throwing.
            bool Applyfromlocaldata = false;

            using (System.Net.WebClient myWebClient = new System.Net.WebClient())
            {
                try
                {
                    // The file is written to the same base-directory path that the read below uses.
                    myWebClient.DownloadFile(ExcelURLFileName, ExcelFileName);
                    Applyfromlocaldata = true;
                }
                catch (Exception) { }
            }

            // Any download failure is ignored, and the embedded resource copy is written to the
            // same path instead, so the read below still has a file to open.
            if (!Applyfromlocaldata)
            {
                CLS_FileAccess.WriteFile(ExcelFileName, Resources.Estatus_Default);
            }


            // Reads the whole workbook into a DataSet before the file is removed.
            DataSet CatalogoData = CLS_Excel.GetExcelDataXLSX(ExcelFileName);

            // The file is deleted after reading whichever source it came from; a failed delete is
            // ignored so it cannot fail the call.
            if (System.IO.File.Exists(ExcelFileName))
            {
                try
                {
                    System.IO.File.Delete(ExcelFileName);
                }
                catch (Exception)
                {
                   
                }
            }


            // Returns only the first sheet's table; any further sheets in the workbook are
            // dropped.
            return CatalogoData.Tables[0];
        }

        #region BOOK
        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            try
            {
                // The header table has the book's own name, and the detail table has a separate
                // name.
                CLS_BookInfo BookInfo = new CLS_BookInfo();
                BookInfo.Name = BookName;
                BookInfo.Description = BookName;
                BookInfo.HeaderTableName = BookName;
                BookInfo.DetailTableName = "EstatusDET";
                BookInfo.IsForModule = true;


                CLS_Template TemplateBook = new CLS_Template();
                TemplateBook.Description = BookName;
                TemplateBook.Fields = GetTemplateFieldCollection();
                TemplateBook.Version = this.TemplateVersion;

                return new CLS_BookStructure(AssemblyName, BookInfo, BookName, TemplateBook);

            }
            catch (Exception ex)
            {

                // Prefixes the method name to the message so the source is visible in the text.
                throw new Exception(string.Format("GetBookStructure:  {0}", ex.Message));
            }
        }

        public CLS_Template_Field_Collection GetTemplateFieldCollection()
        {
            CLS_Template_Field_Collection TemplateFields = new CLS_Template_Field_Collection();
            List<string> TemplateFieldDefinition = new List<string>();

            {
                // Each definition holds twelve comma-separated values: field name, description,
                // type, length, hide, mandatory, base field, multiline, read-only, e-mail, default
                // value and section. They are later split on commas, so no value may contain one.
                TemplateFieldDefinition.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}",
                     "TEstatus", "TEstatus", "Numero", "0", "No", "No", "0", "No", "No", "No", "", "E"));

                TemplateFieldDefinition.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}",
                    BookName, BookName, "Texto", "4000", "No", "No", "0", "No", "No", "No", "0", "E"));
            }


            // Y and tab index are increased before each field is placed, so the first field sits
            // at Y 25 with tab index 5 and the second at Y 45 with tab index 10.
            int CoordY_Increment = 20;
            int Coord_Y = 5;

            int Taborder_Increment = 5;
            int TabIndex = 0;
            {

                foreach (string TemplateItemDescription in TemplateFieldDefinition)
                {
                    CLS_Template_Fields TemplateFieldItem = new CLS_Template_Fields();
                    string[] TemplateItemDef = TemplateItemDescription.Split(',');
                    Coord_Y += CoordY_Increment;
                    TabIndex += Taborder_Increment;
                    TemplateFieldItem.Coord_X = 5;
                    TemplateFieldItem.Coord_Y = Coord_Y;
                    TemplateFieldItem.TabIndex = TabIndex;
                    // Only the exact text "Si" sets a flag; "No" or any other value gives false.
                    TemplateFieldItem.Hide = TemplateItemDef[4] == "Si" ? true : false;
                    TemplateFieldItem.isMandatory = TemplateItemDef[5] == "Si" ? true : false;
                    TemplateFieldItem.FieldName = TemplateItemDef[0];
                    TemplateFieldItem.Description = TemplateItemDef[1];
                    // A type word not listed here leaves FieldType unset.
                    switch (TemplateItemDef[2])
                    {
                        case "Texto":
                            TemplateFieldItem.FieldType = "TEXTO";
                            break;
                        case "Clave":
                            TemplateFieldItem.FieldType = "CLAVE";
                            break;
                        case "Numero":
                            TemplateFieldItem.FieldType = "NUMERO";
                            TemplateFieldItem.Letter = "";
                            break;
                        case "Fecha":
                            TemplateFieldItem.FieldType = "FECHA";
                            break;
                        case "Archivo":
                            TemplateFieldItem.FieldType = "ARCHIVO";
                            break;
                        case "SINO":
                            TemplateFieldItem.FieldType = "SINO";
                            break;
                    }
                    // A length of "0" leaves Length at its default, but Width below is still
                    // computed from that same value.
                    if (TemplateItemDef[3] != "0")
                    {
                        TemplateFieldItem.Length = Convert.ToInt32(TemplateItemDef[3]);
                    }

                    if (TemplateItemDef[6] != "0")
                    {
                        TemplateFieldItem.BaseField = Convert.ToInt32(TemplateItemDef[6]);
                    }

                    TemplateFieldItem.MultiLine = TemplateItemDef[7] == "Si" ? true : false;

                    TemplateFieldItem.IsEmail = TemplateItemDef[9] == "Si" ? true : false;
                    // Clamps the length into the range 112 to 500: the first field's length 0
                    // gives 112, and the second field's 4000 gives 500. A non-numeric length makes
                    // Convert.ToInt32 throw.
                    TemplateFieldItem.Width = Convert.ToInt32(TemplateItemDef[3]) <= 112 ? 112 : (Convert.ToInt32(TemplateItemDef[3]) > 500 ? 500 : Convert.ToInt32(TemplateItemDef[3]));
                    TemplateFieldItem.Read_Only = TemplateItemDef[8] == "Si" ? true : false; ;
                    TemplateFieldItem.DefaultValue = TemplateItemDef[10];
                    // Section "E" or "D" sets both SectionType and ActualizaChecka; any other
                    // value leaves both at their defaults.
                    if (TemplateItemDef[11] == "E")
                    {
                        TemplateFieldItem.SectionType = 'E';
                        TemplateFieldItem.ActualizaChecka = true;
                    }
                    else if (TemplateItemDef[11] == "D")
                    {
                        TemplateFieldItem.SectionType = 'D';
                        TemplateFieldItem.ActualizaChecka = true;
                    }
                    TemplateFields.Add(TemplateFieldItem);
                }
            }
            return TemplateFields;
        }

        #endregion
        #region Catalogos
        #region Diccionarios Y Propiedades Mixtas
        private Dictionary<string, string> CargarDiccionarioCodigos()
        {
            // Add throws on a repeated key, so adding a code that is already present fails on
            // every read of DiccionarioCodigos.
            Dictionary<string, string> Diccionario = new Dictionary<string, string>();

            Diccionario.Add("999", "Error interno: ");
            Diccionario.Add("1001", "Conexion a internet no disponible");
            Diccionario.Add("1002", "No hay espacio en disco");
            Diccionario.Add("1003", "No hay paquetes disponibles a descargar");
            Diccionario.Add("1004", "No se descargaron los paquetes correctamente");
            Diccionario.Add("1005", "Solicitud no valida");
            Diccionario.Add("1006", "Los paquetes de extraccion no fueron encontrados");
            Diccionario.Add("1007", "Se ha dividido la solicitud por un error");
            Diccionario.Add("1008", "La solicitud se ha vencido");
            Diccionario.Add("1009", "No se encontro informacion de la compania");
            Diccionario.Add("1010", "No se encontro la ruta de descarga");
            Diccionario.Add("1011", "No se encontró el paquete de descarga");
            Diccionario.Add("1012", "Error en el Task de Descarga");
            Diccionario.Add("1013", "Error en el Task de Extracción");
            Diccionario.Add("1014", "Error en el Task de Importación");
            Diccionario.Add("1015", "La solicitud ya no podra dividirse a sobrepasado el limite permitido");
            Diccionario.Add("1016", "No se encontro la informacion");
            Diccionario.Add("1017", "Importacíon fallida: ");
            Diccionario.Add("1018", "Paquetes incompletos ");

            // Keys are strings, so callers must look codes up by their text form, for example
            // "301" rather than 301.
            Diccionario.Add("300", "Usuario No Valido");
            Diccionario.Add("301", "XML mal formado");
            Diccionario.Add("302", "Sello mal formado");
            Diccionario.Add("303", "Sello no corresponde con RFCSolicitante");
            Diccionario.Add("304", "Certificado revocado o caduco");
            Diccionario.Add("305", "Certificado invalido");

            //Logica de la peticion Metadata

            Diccionario.Add("5000", "Solicitud recibida con exito");
            Diccionario.Add("5002", "Se agotaron las solicitudes de por vida");
            Diccionario.Add("5003", "Tope maximo (Se supero el limite de comprobantes CFDI O Metadata)");
            //Logica body
            Diccionario.Add("5004", "No genero paquetes");
            Diccionario.Add("5005", "Solicitud duplicada");
            //Logica Verificación Metadata
            Diccionario.Add("5007", "No existe el paquete solicitado");
            //Logica Descarga de Paquete
            Diccionario.Add("5008", "Máximo de descargas permitidas");
            Diccionario.Add("404", "Error no controlado");

                       
            return Diccionario;
        }

        public static int[] GetEstatus()
        {
            // Returns a new array on each call, so a caller can change its copy without affecting
            // others. The ids are not in sorted order, and the method is static, so it needs no
            // instance or connection.
            return new int[] { 1, 0, 2, 3, 7, 9, 10, 11, 20, 8, 27, 30, 31, 38, 26, 28,19};
        }

        #endregion
        #endregion
    }
}
