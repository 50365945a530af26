/*
 * Builds the pieces this business layer hands out: it forwards most calls unchanged to one
 * data-access object held in a field, turns a stored verification record into a printable text
 * summary, and builds the field layout of the book template. The layout comes either from a fixed
 * list of 26 entries or from a layout table read out of an XML file whose directory comes from the
 * general configuration. Both sources become comma-joined strings of twelve positions that one
 * shared parsing loop turns into fields. GetBookStructure chooses the source through CHK, which
 * must be set before it is called.
 */
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer.GeneralConfig;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects.GeneralConfig;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using System.Text;

namespace LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer {
    /// <summary>
    /// One instance keeps state between calls: the data-access object, the CHK switch and the last
    /// template version read from XML, so a reused instance carries these values into later calls.
    /// </summary>
    public class CLS_Articulo69B_BAL {
        public const string BookName = "RFCArticulo69B";
        public const string TemplateVersion = "4.2.2.1";
        /// <summary>
        /// Every pass-through method and the ConnectionString property go through this single
        /// instance, so a connection string set on this class is what those data-access calls use.
        /// </summary>
        private CLS_Articulo69BDAL CLS_Articulo69BDAL = new CLS_Articulo69BDAL();
        private DataTable dtResults = new DataTable();
        private DataTable dtInformation = new DataTable();
        private DataSet dtTMPResult = new DataSet();
        private DataSet dtWSResult = new DataSet();
        public const string EnvioCorreoListaNegra = "EnvioCorreoArt69B";
        private bool _CHK;
        private DataTable dtTiposFichero = new DataTable();
        /// <summary>
        /// Starts equal to TemplateVersion and is overwritten only when
        /// GetFieldCollectionStructureDinamic finds a Version table in the XML; otherwise it keeps
        /// the constant or whatever an earlier call on this instance read.
        /// </summary>
        public string TemplateVersionDinamic = TemplateVersion;

        /// <summary>
        /// Reads and writes the data-access object's own property, so nothing is stored in this
        /// class.
        /// </summary>
        public string ConnectionString { get { return CLS_Articulo69BDAL.ConnectionString; } set { CLS_Articulo69BDAL.ConnectionString = value; } }
        /// <summary>
        /// When false, which is the default for a new instance, GetBookStructure builds the layout
        /// from the XML file; when true it uses the fixed list and the constant version.
        /// </summary>
        public bool CHK { get { return this._CHK; } set { this._CHK = value; } }

        /// <summary>
        /// Se usa al checkar la empresa
        /// </summary>
        public int AlaterBook69B() {
            // Returns the data-access result unchanged.
            return this.CLS_Articulo69BDAL.AlaterBook69B();
        }
        /// <summary>
        /// Método para llenar la información de los tipos de persona y los próximos datos del SAT
        /// </summary>
        public void VerifyDefaultProceduresA69B(bool FromCHK) {
            CLS_Articulo69BDAL.VerifyDefaultProceduresA69B(FromCHK);
        }
        /// <summary>
        /// Método para llenar el grid con bitacora en partuicular
        /// </summary>
        public DataTable LoadGridIndidualA69B(CLS_Enums_Info.OriginType Origen, CLS_Enums_Info.LoadType Verificacion, CLS_Enums_Info.VerificationType TipoVerificacion, string RFCs, SqlConnection Connection) {
            // The caller owns the SqlConnection passed here and in the next two methods; it is
            // handed straight to the data-access layer.
            return this.CLS_Articulo69BDAL.LoadGridIndidualA69B(Origen, Verificacion, TipoVerificacion, RFCs, Connection);
        }
        /// <summary>
        /// Método para llenar el grid con bitacora en general
        /// </summary>
        public DataTable LoadGridGeneralA69B(CLS_Enums_Info.LoadType Verificar, CLS_Enums_Info.VerificationType TipoVerificacion, CLS_Enums_Info.OriginType Origen, SqlConnection Connection) {
            return this.CLS_Articulo69BDAL.LoadGridGeneralA69B(Verificar, TipoVerificacion, Origen, Connection);
        }
        /// <summary>
        /// Método para guardar los datos de bitacora
        /// </summary>
        public DataTable InsertBookA69B(CLS_Enums_Info.OriginType Origen, string Usuario, SqlConnection Connection) {
            return this.CLS_Articulo69BDAL.InsertBookA69B(Origen, Usuario, Connection);
        }
        /// <summary>
        /// Plantilla de Articulo 69B por un determinado id bitacora
        /// </summary>
        public string GetPlantillaArticulo69B(int IdBitacora) {
            // Any exception in this block, including one from the record lookup, is rethrown as a
            // plain Exception with a prefixed message; only the original message text is carried
            // over.
            try {
                CLS_HistorialVerificacionArticulo69BAL DAL = new CLS_HistorialVerificacionArticulo69BAL();
                // If the lookup yields null, the first property read below throws and the catch
                // rewraps it.
                CLS_HistorialVerificacionArticulo69Info ResultBitacoraVerificacion = DAL.GetEntityObject(IdBitacora);

                StringBuilder Template = new StringBuilder("");
                Template.AppendLine();
                Template.AppendLine("*************************************************");
                Template.AppendLine("         Análisis de información del SAT         ");
                Template.AppendLine(string.Format("                        [{0}]                    ", ResultBitacoraVerificacion.FechaVerificacion));
                Template.AppendLine();
                Template.AppendLine(string.Format("   Total de clientes y proveedores verificados: {0}", ResultBitacoraVerificacion.TotalVericacion));
                Template.AppendLine(string.Format("      RFCs encontrados en la lista negra: {0}", ResultBitacoraVerificacion.CantidadEncontrados));
                Template.AppendLine(string.Format("                   Clientes a Notificar: {0}", ResultBitacoraVerificacion.CantidadRFCClientes));
                Template.AppendLine(string.Format("                   Proveedores a Notificar: {0}", ResultBitacoraVerificacion.CantidadRFCProveedores));
                Template.AppendLine();

                // The comparison upper-cases the stored message, so the marker text matches in any
                // letter case; a null Message throws here and ends up in the catch.
                if (ResultBitacoraVerificacion.Message.ToUpper() == "CLICK AQUI PARA CONTINUAR ->")
                    Template.AppendLine("     (*) Seleccione la pestaña de encontrados");
                else
                    Template.AppendLine("                       Sin Información!");

                // The stored message is printed after either hint line.
                Template.AppendLine(ResultBitacoraVerificacion.Message + "");

                return Template.ToString();

            } catch (Exception ex) {
                throw new Exception("Error: No se pudo obtener la plantilla de artiulo 69B " + ex.Message);
            }
        }
        /// <summary>
        /// Método para cambiar el estatus de la bitacora
        /// </summary>
        public int CambiarEstatusInvestigacion(string ListaID, string Estatus) {
            // Passes the list of ids and the new status through unchanged and returns the
            // data-access result.
            return this.CLS_Articulo69BDAL.CambiarEstatusInvestigacion(ListaID, Estatus);
        }
        /// <summary>
        /// Obtiene una lista de RFCs para consultar las sucursales en la busqueda de facturas.
        /// </summary>
        public DataTable GetListaRFCSucursales(string ConexionSucursales, string Empresa, string Division, CLS_Enums_Info.OriginType OriginType, string DivisionOrigen) {
            // Forwards to the data-access method GetRFCSListaNegra with the arguments in the same
            // order; the branch connection travels as a string, not as an open SqlConnection.
            return CLS_Articulo69BDAL.GetRFCSListaNegra(ConexionSucursales, Empresa, Division, OriginType, DivisionOrigen);
        }
        /// <summary>
        /// Método para obtener el concentrado por división
        /// </summary>
        public DataTable LoadConcentradoXDivisionA69B(CLS_Enums_Info.TotalInvoices TotalFacturas, CLS_Enums_Info.InvoicesModule Modulo, CLS_Enums_Info.OriginType OriginType, string Division, string DivisionOrigen, string Empresa, CLS_Enums_Info.ConcentratedReport Detalles, string Connection) {
            // Unlike the grid loaders, this takes the connection as a string and leaves opening it
            // to the data-access layer.
            return this.CLS_Articulo69BDAL.LoadConcentradoXDivisionA69B(TotalFacturas, Modulo, OriginType, Division, DivisionOrigen, Empresa, Detalles, Connection);
        }
        /// <summary>
        /// Estructura de la plantilla de art 69B estática
        /// </summary>
        /// <returns>fields</returns>
        public CLS_Template_Field_Collection GetFieldCollectionStructure() {
            // Used by GetBookStructure when CHK is true; the fixed list below always produces the
            // same 26 fields in the same order.
            CLS_Template_Field_Collection fields = new CLS_Template_Field_Collection();

            // Each entry holds twelve comma-separated positions: name, description, type code,
            // length, hide, mandatory, base field, multiline, read-only, is-email, default value
            // and section letter. Because the loop splits on commas, a name or default containing
            // a comma would shift every later position.
            List<string> Templates = new List<string>(){
               string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}","H_RFC","H_RFC","1","36","N","N","-1","N","N","N",string.Empty,"E"),
               string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}","H_Nombre","H_Nombre","1","108","N","N","-1","N","N","N",string.Empty,"E"),
               string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}","H_Edo","H_Edo","1","36","N","N","-1","N","N","N",string.Empty,"E"),
               string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}","H_Situacion","H_Situacion","1","55","N","N","-1","N","N","N",string.Empty,"E"),
               string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}","H_Fecha_Pub_Presuntos","H_Fecha_Pub_Presuntos","1","35","N","N","-1","N","N","N",string.Empty,"E"),
               string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}","H_RFC_Registrado","H_RFC_Registrado","1","55","N","N","-1","N","N","N",string.Empty,"E"),
               string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}","H_Name_Registered","H_Name_Registered","1","35","N","N","-1","N","N","N",string.Empty,"E"),
               string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}","H_Edo_Official_Registro","H_Edo_Official_Registro","1","55","N","N","-1","N","N","N",string.Empty,"E"),
               string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}","H_Num_Oficio","H_Num_Oficio","1","35","N","N","-1","N","N","N",string.Empty,"E"),
               string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}","H_Fecha_Official","H_Fecha_Official","1","35","N","N","-1","N","N","N",string.Empty,"E"),
               string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}","H_SOURCE_LINK","H_SOURCE_LINK","1","55","N","N","-1","N","N","N",string.Empty,"E"),
               string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}","H_URL New","H_URL New","1","35","N","N","-1","N","N","N",string.Empty,"E"),
               string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}","H_Tipo_Persona","H_Tipo_Persona","1","35","N","N","-1","N","N","N",string.Empty,"E"),
               string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}","H_Comentario","H_Comentario","1","55","N","N","-1","N","N","N",string.Empty,"E"),
               string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}","H_CLIENTE","H_CLIENTE","1","55","N","N","-1","N","N","N",string.Empty,"E"),
               string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}","H_Proveedor","H_Proveedor","8","-1","N","N","-1","N","N","N",string.Empty,"E"),
               string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}","H_NomEmpresa","H_NomEmpresa","1","55","N","N","-1","N","N","N",string.Empty,"E"),
               string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}","H_GRUPO","H_GRUPO","1","36","N","N","-1","N","N","N",string.Empty,"E"),
               string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}","H_BASE","H_BASE","1","55","N","N","-1","N","N","N",string.Empty,"E"),
               string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}","H_USUARIO","H_USUARIO","1","55","N","N","-1","N","N","N",string.Empty,"E"),
               string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}","H_Campo21","H_Campo21","1","55","N","N","-1","N","N","N",string.Empty,"E"),
               string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}","H_Campo22","H_Campo22","1","55","N","N","-1","N","N","N",string.Empty,"E"),
               string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}","H_Campo23","H_Campo23","9","-1","N","N","-1","N","N","N",string.Empty,"E"),
               string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}","H_Campo24","H_Campo24","1","108","N","N","-1","N","N","N",string.Empty,"E"),
               string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}","H_Campo25","H_Campo25","8","-1","N","N","-1","N","N","N",string.Empty,"E"),
               string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}","H_Campo26","H_Campo26","1","36","N","N","-1","N","N","N",string.Empty,"E")
            };

            // Y and TabIndex are incremented before use, so the first field sits at Y 25 with
            // TabIndex 5, the second at Y 45 with TabIndex 10, and so on; X is always 5.
            int y = 5;
            int TabIndex = 0;
            foreach (string s in Templates) {
                CLS_Template_Fields Field = new CLS_Template_Fields();
                string[] Split_Temps = s.Split(',');
                y = y + 20;
                TabIndex = TabIndex + 5;
                Field.Coord_X = 5;
                Field.Coord_Y = y;
                Field.TabIndex = TabIndex;
                Field.Hide = (Split_Temps[4] == "Y") ? true : false;
                Field.isMandatory = (Split_Temps[5] == "Y") ? true : false;
                Field.FieldName = Split_Temps[0];
                Field.Description = Split_Temps[1];
                // Codes not listed leave FieldType at its default, and code 9 stores the literal
                // text "9"; only the selection type also clears Letter.
                switch (Split_Temps[2]) {
                    case "1": Field.FieldType = "TEXTO"; break;
                    case "2": Field.FieldType = "NUMERICO"; break;
                    case "6": Field.FieldType = "SELECCIÓN"; Field.Letter = string.Empty; break;
                    case "8": Field.FieldType = "ARCHIVO"; break;
                    case "7": Field.FieldType = "IMAGEN"; break;
                    case "9": Field.FieldType = "9"; break;
                }
                // A length or base field of "-1" means none was given, so the property keeps its
                // default; any other text must parse as an integer or Convert.ToInt32 throws.
                if (Split_Temps[3] != "-1") { Field.Length = Convert.ToInt32(Split_Temps[3]); }
                if (Split_Temps[6] != "-1") { Field.BaseField = Convert.ToInt32(Split_Temps[6]); }
                Field.MultiLine = (Split_Temps[7] == "Y") ? true : false;
                Field.IsEmail = (Split_Temps[9] == "Y") ? true : false;
                // Width is the length clamped to the range 112 to 500: 36 or 108 gives 112, 300
                // gives 300 and 900 gives 500; "-1" and "0" also give 112.
                Field.Width = Convert.ToInt32(Split_Temps[3]) > 112 ? Convert.ToInt32(Split_Temps[3]) > 500 ? 500 : Convert.ToInt32(Split_Temps[3]) : 112;
                Field.Read_Only = (Split_Temps[8] == "Y") ? true : false;
                Field.DefaultValue = Split_Temps[10];
                // Only sections E and D set SectionType and mark the field with ActualizaChecka;
                // any other letter leaves both at their defaults.
                if (Split_Temps[11] == "E") {
                    Field.SectionType = 'E';
                    Field.ActualizaChecka = true;
                } else if (Split_Temps[11] == "D") {
                    Field.SectionType = 'D';
                    Field.ActualizaChecka = true;
                }
                fields.Add(Field);
            }

            return fields;
        }
        /// <summary>
        /// Estructura de la plantilla de art 69B de forma dinamica
        /// </summary>
        public CLS_Template_Field_Collection GetFieldCollectionStructureDinamic() {
            // Used by GetBookStructure when CHK is false; besides returning the fields, it can
            // update TemplateVersionDinamic as a side effect.
            CLS_Template_Field_Collection fields = new CLS_Template_Field_Collection();
            List<string> Templates = new List<string>();

            var DAL_FilesLN = new CLS_ConfiguracionLNBAL();
            // The general configuration supplies the directory that the layout file is read from.
            CLS_ConfiguracionLNInfo entityConfigInfo = DAL_FilesLN.GetGeneralConfigInfo();

            System.Data.DataSet XMLparam = new System.Data.DataSet();
            // The file name already begins with a backslash, so the configured directory is
            // expected not to end in one. A missing file makes ReadXml throw, and nothing here
            // catches that.
            string nombre_archivo = @"\FileCfdiRecService.xml";
            XMLparam.ReadXml(entityConfigInfo.DirDescargaXML + nombre_archivo);

            if (XMLparam != null)
                if (XMLparam.Tables.Contains("LayoutsRFCArticulo69B") && XMLparam.Tables["LayoutsRFCArticulo69B"].Rows.Count > 0) {
                    // The version is read only when layout rows exist, and only from column
                    // IdVersionArt69B of the first Version row.
                    if (XMLparam != null && XMLparam.Tables.Contains("Version") && XMLparam.Tables["Version"].Rows.Count > 0)
                        TemplateVersionDinamic = XMLparam.Tables["Version"].Rows[0]["IdVersionArt69B"].ToString();

                    foreach (System.Data.DataRow row in XMLparam.Tables["LayoutsRFCArticulo69B"].Rows) {
                        // The IDS row and the names listed below, compared in upper case, are
                        // skipped, so a dynamic layout never contains H_TIPO_PERSONA, H_CLIENTE or
                        // H_PROVEEDOR even though the fixed list has them.
                        if (row["CAMPO_ORIGEN"].ToString().ToUpper() != "IDS") {
                            if (row["CAMPO_ORIGEN"].ToString().ToUpper() != "H_TIPO_PERSONA" && row["CAMPO_ORIGEN"].ToString().ToUpper() != "H_TIPO PERSONA" && row["CAMPO_ORIGEN"].ToString().ToUpper() != "H_TIPO" && row["CAMPO_ORIGEN"].ToString().ToUpper() != "H_COMENT" && row["CAMPO_ORIGEN"].ToString().ToUpper() != "COLOR_TEXTO" && row["CAMPO_ORIGEN"].ToString().ToUpper() != "COLOR_FONDO" && row["CAMPO_ORIGEN"].ToString().ToUpper() != "CLIENTE" && row["CAMPO_ORIGEN"].ToString().ToUpper() != "PROVEEDOR" && row["CAMPO_ORIGEN"].ToString().ToUpper() != "H_CLIENTE" && row["CAMPO_ORIGEN"].ToString().ToUpper() != "H_PROVEEDOR") {
                                // TIPO_DATO decides the type code: TEXTO becomes code 1 and keeps
                                // LARGO_CAMPO as its length, with MEMO turned into 0. A
                                // LARGO_CAMPO that is neither MEMO nor a number makes
                                // Convert.ToInt32 throw in the loop below.
                                if (row["TIPO_DATO"].ToString().ToUpper() == "TEXTO")
                                    Templates.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", row["CAMPO_ORIGEN"].ToString(), row["CAMPO_ORIGEN"].ToString(), "1", row["LARGO_CAMPO"].ToString().ToUpper() == "MEMO" ? "0" : row["LARGO_CAMPO"].ToString(), "N", "N", "-1", "N", "N", "N", string.Empty, "E"));
                                // File fields carry no length, so their width falls back to the
                                // minimum of 112.
                                if (row["TIPO_DATO"].ToString().ToUpper() == "ARCHIVO")
                                    Templates.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", row["CAMPO_ORIGEN"].ToString(), row["CAMPO_ORIGEN"].ToString(), "8", "-1", "N", "N", "-1", "N", "N", "N", string.Empty, "E"));
                                // A TIPO_DATO of "6" maps to internal code 9, which the loop
                                // stores as FieldType "9", while SELECCIÓN maps to code 6; any
                                // other TIPO_DATO value adds no field.
                                if (row["TIPO_DATO"].ToString().ToUpper() == "6")
                                    Templates.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", row["CAMPO_ORIGEN"].ToString(), row["CAMPO_ORIGEN"].ToString(), "9", "-1", "N", "N", "-1", "N", "N", "N", string.Empty, "E"));
                                if (row["TIPO_DATO"].ToString().ToUpper() == "SELECCIÓN")
                                    Templates.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", row["CAMPO_ORIGEN"].ToString(), row["CAMPO_ORIGEN"].ToString(), "6", "-1", "N", "N", "-1", "N", "N", "N", string.Empty, "E"));
                            }
                        }
                    }
                }
            // Same parsing and layout as the fixed-list loop, so the two methods must be changed
            // together to keep positions, widths and tab order alike.
            int y = 5;
            int TabIndex = 0;
            foreach (string s in Templates) {
                CLS_Template_Fields Field = new CLS_Template_Fields();
                string[] Split_Temps = s.Split(',');
                y = y + 20;
                TabIndex = TabIndex + 5;
                Field.Coord_X = 5;
                Field.Coord_Y = y;
                Field.TabIndex = TabIndex;
                Field.Hide = (Split_Temps[4] == "Y") ? true : false;
                Field.isMandatory = (Split_Temps[5] == "Y") ? true : false;
                Field.FieldName = Split_Temps[0];
                Field.Description = Split_Temps[1];
                switch (Split_Temps[2]) {
                    case "1": Field.FieldType = "TEXTO"; break;
                    case "2": Field.FieldType = "NUMERICO"; break;
                    case "6": Field.FieldType = "SELECCIÓN"; Field.Letter = string.Empty; break;
                    case "8": Field.FieldType = "ARCHIVO"; break;
                    case "7": Field.FieldType = "IMAGEN"; break;
                    case "9": Field.FieldType = "9"; break;
                }
                if (Split_Temps[3] != "-1") { Field.Length = Convert.ToInt32(Split_Temps[3]); }
                if (Split_Temps[6] != "-1") { Field.BaseField = Convert.ToInt32(Split_Temps[6]); }
                Field.MultiLine = (Split_Temps[7] == "Y") ? true : false;
                Field.IsEmail = (Split_Temps[9] == "Y") ? true : false;
                // The clamp gives 112 for MEMO texts because their length was turned into 0 above.
                Field.Width = Convert.ToInt32(Split_Temps[3]) > 112 ? Convert.ToInt32(Split_Temps[3]) > 500 ? 500 : Convert.ToInt32(Split_Temps[3]) : 112;
                Field.Read_Only = (Split_Temps[8] == "Y") ? true : false;
                Field.DefaultValue = Split_Temps[10];
                if (Split_Temps[11] == "E") {
                    Field.SectionType = 'E';
                    Field.ActualizaChecka = true;
                } else if (Split_Temps[11] == "D") {
                    Field.SectionType = 'D';
                    Field.ActualizaChecka = true;
                }
                fields.Add(Field);
            }

            return fields;
        }
        /// <summary>
        /// Método para obtener la estructura del libro
        /// </summary>
        public CLS_BookStructure GetBookStructure(string AssemblyName) {
            // The book header is created with both folios at 1, in Closed status, with its name
            // and header table name both set to BookName.
            string BookInformation = "Documento para guardar informacion de Art69B";
            CLS_BookInfo bookInfo = new CLS_BookInfo();
            bookInfo.ActualFolio = 1;
            bookInfo.InitialFolio = 1;
            // Takes the login of the user stored in the global user object, so that object has to
            // be filled before this is called.
            bookInfo.LastUser = LORVAVEX.EVRERA.GLOBAL.gUsuario.Login;
            bookInfo.Name = BookName;
            bookInfo.Description = "A continuación se muestra información obtenida del SAT, para su identificación ";
            bookInfo.HeaderTableName = BookName;
            bookInfo.Status = CLS_BookInfo.eStatus.Closed;

            CLS_Template template = new CLS_Template();
            template.Description = BookName;
            // Fields is assigned before Version, so in dynamic mode the XML read fills
            // TemplateVersionDinamic first and the next line returns the freshly read version;
            // swapping the two lines would return the previous value.
            template.Fields = CHK ? GetFieldCollectionStructure() : this.GetFieldCollectionStructureDinamic();
            template.Version = CHK ? CLS_Articulo69B_BAL.TemplateVersion : TemplateVersionDinamic;
            CLS_BookStructure bookStructure = new CLS_BookStructure(AssemblyName, bookInfo, BookInformation, template);
            return bookStructure;
        }
        /// <summary>
        /// Holds the same e-mail template name as the EnvioCorreoListaNegra constant of the class,
        /// so the value is reachable under either name.
        /// </summary>
        public struct EmailTemplateNames {
            public const string EnvioCorreoListaNegra = "EnvioCorreoArt69B";
        }
    }
}
