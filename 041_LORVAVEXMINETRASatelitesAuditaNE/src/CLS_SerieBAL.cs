/*
 * Builds the storage layout for invoice series and their folio ranges, and passes series queries
 * through to the data layer. The constructor creates the data-access object that GetSeries uses
 * and sets BookName to its default. GetSeriesBookStructure reads BookName to fill a book header,
 * adds a fixed, ordered list of template fields to one collection, and wraps the header, a
 * description, the template and the caller's assembly name in a CLS_BookStructure. Any failure
 * while building it is logged to the console and thrown again as a plain Exception.
 */
using System.Collections.Generic;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using static LORVAVEX.EVRERA.GLOBAL;
using System;
using System.Windows.Forms;
using System.Xml.Schema;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    /// <summary>
    /// Lógica de negocio de la entidad CLS_Serie.
    /// </summary>
    public class CLS_SerieBAL
    {
        #region Propiedades

        /// <summary>
        /// Managed access to <see cref="DataLayer.CLS_SerieDAL"/>
        /// </summary>
        CLS_SerieDAL m_SerieDAl;

        /// <summary>
        /// Accessor BookName
        /// </summary>
        public string BookName { get; set; }

        /// <summary>
        /// Accessor ConnectionString
        /// </summary>
        public string ConnectionString { get; set; }

        #endregion

        #region Constructores

        /// <summary>
        /// Constructor sin parámetros.
        /// </summary>
        public CLS_SerieBAL()
        {
            // One data-access instance is created per business object and kept for the object's
            // lifetime; GetSeries depends on it being set here.
            m_SerieDAl = new CLS_SerieDAL();
            // BookName later becomes the book name, its header table name and the template
            // description, so a caller that changes it must do so before calling
            // GetSeriesBookStructure.
            this.BookName = "Aud_Series";
        }
        #endregion

        #region Series
        private const string LorvavexRequestFoliosMail = "folios@service.example";
        /// <summary>
        /// This value is written into the template's Version in GetSeriesBookStructure, so every
        /// structure built here carries the same version string.
        /// </summary>
        public const string TemplateVersion = "4.4.5.1";
        #endregion

        #region Consultas de series
        /// <summary>
        /// Returns List
        /// </summary>
        /// <method name="GetSeries">List</method>
        /// <returns> Series</returns>
        public List<LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CLS_SerieInfo> GetSeries()
        {
            // No filtering or caching happens here; the list comes straight from CLS_SerieDAL.
            return m_SerieDAl.GetSeries();
        }
        #endregion

        #region BookSeries Structures
        /// <summary>
        /// The result is built fresh on each call from BookName, the current global user and
        /// hard-coded field definitions; _AssemblyName is only passed through to the
        /// CLS_BookStructure constructor.
        /// </summary>
        public CoreFoundation.eBook.BusinessLayer.CLS_BookStructure GetSeriesBookStructure(string _AssemblyName)
        {
            try
            {
                // This longer text goes to CLS_BookStructure as its own argument, separate from
                // the short _Book.Description set below.
                string BookDescription = "Book para almacenar los datos de las series y los folios.";
                CoreFoundation.eBook.EntityObjects.CLS_BookInfo _Book = new CoreFoundation.eBook.EntityObjects.CLS_BookInfo();
                // A new book's current folio and its first folio both start at 1.
                _Book.ActualFolio = 1;
                _Book.InitialFolio = 1;
                // The login is read from the global user object when this method runs, so the
                // structure records whoever is logged in at that moment.
                _Book.LastUser = gUsuario.Login;
                _Book.Name = BookName;
                _Book.Description = "Series/Folios";
                // The header table name is the same string as the book name, so with the default
                // both are "Aud_Series".
                _Book.HeaderTableName = BookName;
                _Book.Status = CoreFoundation.eBook.EntityObjects.CLS_BookInfo.eStatus.Activo;
                _Book.IsForModule = true;

                /// BookName The Template Description is the same as the book name.
                CoreFoundation.eBook.BusinessLayer.CLS_Template_Field_Collection _Fields = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Field_Collection();
                // A single variable is reused for every field. Each block assigns a new instance
                // before it sets any property, because changing the previous object after Add
                // would change the field already in the collection.
                CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields _Field;

                //Debe estar ordenada asi siempre.
                _Field = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
                // The 'E' section fields sit at X 5 and move down 20 per field: 5, 25, 45, 65, 85,
                // 105, 125, 145, 165. Their TabIndex values rise in the same order as they are
                // added.
                _Field.Coord_X = 5;
                _Field.Coord_Y = 5;
                _Field.Description = "RFC";
                _Field.Documentation = "RFC usado para esta serie";
                _Field.FieldName = "RFC";
                _Field.FieldType = "TEXTO";
                _Field.isMandatory = true;
                _Field.Length = 20;
                // Across this method, Letter is "A" through "H" on eight fields in the order they
                // are added: OperationType, NextFolio, Active, BookId, ApprovalNumber,
                // ApprovalYear, FirstFolio, LastFolio. The other fields either get an empty Letter
                // or are not assigned one.
                _Field.Letter = "";
                _Field.Read_Only = false;
                _Field.SectionType = 'E';
                _Field.TabIndex = 0;
                _Field.Width = 112;
                _Fields.Add(_Field);

                //Debe estar ordenada asi siempre.
                _Field = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
                _Field.Coord_X = 5;
                _Field.Coord_Y = 25;
                _Field.Description = "Tipo Operacion:";
                _Field.Documentation = "Tipo de operacion de la serie";
                _Field.FieldName = "OperationType";
                // OperationType is numeric but is still given a Length of 20, the same as the RFC
                // text field.
                _Field.FieldType = "NUMERO";
                _Field.isMandatory = true;
                _Field.Length = 20;
                _Field.Letter = "A";
                _Field.Read_Only = false;
                _Field.SectionType = 'E';
                _Field.TabIndex = 5;
                _Field.Width = 112;
                _Fields.Add(_Field);

                //Debe estar ordenada asi siempre.
                _Field = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
                _Field.Coord_X = 5;
                _Field.Coord_Y = 45;
                _Field.Description = "Serie";
                _Field.Documentation = "Serie";
                _Field.FieldName = "Series";
                _Field.FieldType = "TEXTO";
                _Field.isMandatory = true;
                // The series code itself is limited to 10 characters.
                _Field.Length = 10;
                _Field.Letter = "";
                _Field.Read_Only = false;
                _Field.SectionType = 'E';
                _Field.TabIndex = 10;
                _Field.Width = 112;
                _Fields.Add(_Field);

                //Debe estar ordenada asi siempre.
                _Field = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
                _Field.Coord_X = 5;
                _Field.Coord_Y = 65;
                _Field.Description = "Sig. Folio";
                _Field.Documentation = "Siguente Folio a utilizar";
                // NextFolio gets no Length, so it keeps whatever default CLS_Template_Fields has.
                _Field.FieldName = "NextFolio";
                _Field.FieldType = "NUMERO";
                _Field.isMandatory = true;
                _Field.Letter = "B";
                _Field.Read_Only = false;
                _Field.SectionType = 'E';
                _Field.TabIndex = 15;
                _Field.Width = 112;
                _Fields.Add(_Field);

                //Debe estar ordenada asi siempre.
                _Field = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
                _Field.Coord_X = 5;
                _Field.Coord_Y = 85;
                _Field.Description = "Activo";
                _Field.Documentation = "Indica si la serie esta activa";
                _Field.FieldName = "Active";
                // "SINO" is the field type used for yes/no flags such as Active, IsRetencion and
                // OmitirFactura.
                _Field.FieldType = "SINO";
                _Field.isMandatory = true;
                _Field.Letter = "C";
                _Field.Read_Only = false;
                _Field.SectionType = 'E';
                _Field.TabIndex = 20;
                _Field.Width = 112;
                _Fields.Add(_Field);

                //Debe estar ordenada asi siempre.
                _Field = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
                _Field.Coord_X = 5;
                _Field.Coord_Y = 105;
                _Field.Description = "BookId";
                _Field.Documentation = "Indica el numero de book asignado a la serie";
                // BookId ties a series to a book number.
                _Field.FieldName = "BookId";
                _Field.FieldType = "NUMERO";
                _Field.isMandatory = true;
                _Field.Letter = "D";
                _Field.Read_Only = false;
                _Field.SectionType = 'E';
                _Field.TabIndex = 25;
                _Field.Width = 112;
                _Fields.Add(_Field);

                //Debe estar ordenada asi siempre.
                _Field = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
                _Field.Coord_X = 5;
                _Field.Coord_Y = 125;
                _Field.Description = "Es para Retenciones";
                _Field.Documentation = "Indica si la serie será para retenciones";
                _Field.FieldName = "IsRetencion";
                _Field.FieldType = "SINO";
                _Field.isMandatory = true;
                _Field.Read_Only = false;
                _Field.SectionType = 'E';
                // IsRetencion uses TabIndex 29, which breaks the steps of 5 used by the fields
                // before it, and is given no Letter.
                _Field.TabIndex = 29;
                _Field.Width = 112;
                _Fields.Add(_Field);

                //Debe estar ordenada asi siempre.
                _Field = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
                _Field.Coord_X = 5;
                _Field.Coord_Y = 145;
                _Field.Description = "Timbra Factura?";
                _Field.Documentation = "Indica si la factura será sellada";
                _Field.FieldName = "TimbraFactura";
                // TimbraFactura is stored as TEXTO with Length 10, unlike the SINO flags on either
                // side of it.
                _Field.FieldType = "TEXTO";
                _Field.isMandatory = true;
                _Field.Length = 10;
                _Field.Letter = "";
                _Field.Read_Only = false;
                _Field.SectionType = 'E';
                _Field.TabIndex = 30;
                _Field.Width = 112;
                _Fields.Add(_Field);

                //Debe estar ordenada asi siempre.
                _Field = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
                _Field.Coord_X = 5;
                _Field.Coord_Y = 165;
                _Field.Description = "Omitir Factura?";
                _Field.Documentation = "Indica si la factura podra ser Omitida al generar factura";
                _Field.FieldName = "OmitirFactura";
                _Field.FieldType = "SINO";
                _Field.isMandatory = true;
                _Field.Length = 10;
                _Field.Letter = "";
                _Field.Read_Only = false;
                _Field.SectionType = 'E';
                _Field.TabIndex = 31;
                // Convert.ToString(0) yields "0". This is the only field in the method that sets a
                // DefaultValue.
                _Field.DefaultValue = Convert.ToString(0);
                _Fields.Add(_Field);
                #region Datos Aprobacion
                //Debe estar ordenada asi siempre.
                _Field = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
                _Field.Coord_X = 5;
                _Field.Coord_Y = 65;
                _Field.Description = "Numero Aprovacion";
                _Field.Documentation = "Numero de aprovacion SAT";
                _Field.FieldName = "ApprovalNumber";
                _Field.FieldType = "NUMERO";
                _Field.isMandatory = true;
                _Field.Letter = "E";
                _Field.Read_Only = false;
                // From here on the fields belong to section 'D'. Coord_Y starts again at 65, so
                // the 'D' positions repeat values already used by 'E' fields.
                _Field.SectionType = 'D';
                _Field.TabIndex = 31;
                _Field.Width = 112;
                _Fields.Add(_Field);

                //Debe estar ordenada asi siempre.
                _Field = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
                _Field.Coord_X = 5;
                _Field.Coord_Y = 85;
                _Field.Description = "Año Aprobacion";
                _Field.Documentation = "Año de aporbacion de la serie";
                _Field.FieldName = "ApprovalYear";
                _Field.FieldType = "NUMERO";
                _Field.isMandatory = true;
                _Field.Letter = "F";
                _Field.Read_Only = false;
                _Field.SectionType = 'D';
                _Field.TabIndex = 32;
                _Field.Width = 112;
                _Fields.Add(_Field);
                #endregion

                #region Folios e identificadores
                //Debe estar ordenada asi siempre.
                _Field = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
                _Field.Coord_X = 5;
                _Field.Coord_Y = 105;
                _Field.Description = "Folio Inicial";
                _Field.Documentation = "Indica el primer folio de la serie";
                _Field.FieldName = "FirstFolio";
                _Field.FieldType = "NUMERO";
                _Field.isMandatory = true;
                // FirstFolio and LastFolio ("G" and "H") hold the bounds of the folio range
                // approved for the series.
                _Field.Letter = "G";
                _Field.Read_Only = false;
                _Field.SectionType = 'D';
                _Field.TabIndex = 35;
                _Field.Width = 112;
                _Fields.Add(_Field);

                //Debe estar ordenada asi siempre.
                _Field = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
                _Field.Coord_X = 5;
                _Field.Coord_Y = 145;
                _Field.Description = "Folio Final";
                _Field.Documentation = "Indica el ultimo folio de la serie";
                _Field.FieldName = "LastFolio";
                _Field.FieldType = "NUMERO";
                _Field.isMandatory = true;
                _Field.Letter = "H";
                _Field.Read_Only = false;
                _Field.SectionType = 'D';
                _Field.TabIndex = 40;
                _Field.Width = 112;
                _Fields.Add(_Field);

                //Debe estar ordenada asi siempre.
                _Field = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
                _Field.Coord_X = 5;
                _Field.Coord_Y = 165;
                _Field.Description = "Serial Key";
                _Field.Documentation = "Llave de activacion de la serie";
                _Field.FieldName = "SerialKey";
                _Field.FieldType = "TEXTO";
                _Field.isMandatory = true;
                // SerialKey allows 500 characters and is drawn 400 wide instead of the usual 112.
                _Field.Length = 500;
                _Field.Letter = "";
                _Field.Read_Only = false;
                _Field.SectionType = 'D';
                _Field.TabIndex = 45;
                _Field.Width = 400;
                _Fields.Add(_Field);

                //Debe estar ordenada asi siempre.
                _Field = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
                _Field.Coord_X = 5;
                _Field.Coord_Y = 185;
                _Field.Description = "Archivo Folios";
                _Field.Documentation = "Archivo de Activacion de Folios";
                _Field.FieldName = "XmlFolios";
                _Field.FieldType = "TEXTO";
                _Field.isMandatory = true;
                // XmlFolios has the largest Length in the template, 1000 characters.
                _Field.Length = 1000;
                _Field.Letter = "";
                _Field.Read_Only = false;
                _Field.SectionType = 'D';
                _Field.TabIndex = 50;
                _Field.Width = 400;
                _Fields.Add(_Field);
                #endregion

                CoreFoundation.eBook.BusinessLayer.CLS_Template _Template;
                //Crear el Layout
                _Template = new CoreFoundation.eBook.BusinessLayer.CLS_Template();
                // The template shares BookName through _Book.Name, so a template and its book
                // always carry the same name.
                _Template.Description = _Book.Name;
                _Template.Fields = _Fields;
                _Template.Version = TemplateVersion;

                // The field collection goes into the template in the order it was built. Nothing
                // here sorts it, so reordering the Add calls changes the stored order.
                return new CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(_AssemblyName, _Book, BookDescription, _Template);
            }
            catch (Exception _er)
            {
                // The message is prefixed with the method name. The new Exception does not carry
                // the original as InnerException, so callers see only this message, not the
                // original type or stack.
                string _ermess = "GetSeriesBookStructure: " + _er.Message;
                System.Console.WriteLine(_ermess);
                throw new Exception(_ermess);
            }
        }

        #endregion
    }
}
