/*
 * Describes and serves the series/folio book: GetSeries hands back the series rows read by
 * CLS_SerieDAL, and GetSeriesBookStructure combines a CLS_BookInfo header, a CLS_Template of
 * fifteen field definitions and a description into one CLS_BookStructure for the given assembly.
 * The book name set in the constructor is reused as the header table name and as the template
 * description. Changing BookName before calling GetSeriesBookStructure therefore renames all three
 * together. Nothing is stored here; the structure is only built and returned.
 */
using System;
using System.Collections.Generic;
using LORVAVEX.EVRERA.GLOBAL;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    /// <summary>
    /// Business layer for series: a pass-through for reading series, plus the builder of the book
    /// definition that holds them.
    /// </summary>
    public class CLS_SerieBAL
    {
        /// <summary>
        /// Data access object created once in the constructor and reused by every GetSeries call.
        /// </summary>
        CLS_SerieDAL m_SerieDAl;

        /// <summary>
        /// Book name used by GetSeriesBookStructure for the book, its header table and its template
        /// description.
        /// </summary>
        public string BookName { get; set; }
        public string ConnectionString { get; set; }
        #region Constructor
        public CLS_SerieBAL()
        {
            m_SerieDAl = new CLS_SerieDAL();
            // Default book name; callers may overwrite BookName afterwards, and
            // GetSeriesBookStructure reads whatever value it holds at call time.
            this.BookName = "Aud_Series";
        }
        #endregion

        #region Functions
        /// <summary>
        /// Delegates straight to the DAL, with no filtering or caching in this class.
        /// </summary>
        public List<LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CLS_SerieInfo> GetSeries()
        {
            return m_SerieDAl.GetSeries();
        }

        /// <summary>
        /// Builds the whole series book definition without touching storage: book header, field
        /// template and description, wrapped in a CLS_BookStructure tagged with _AssemblyName. Any
        /// failure while building is written to the console and rethrown as a plain Exception whose
        /// message starts with "GetSeriesBookStructure: ".
        /// </summary>
        public CLS_BookStructure GetSeriesBookStructure(string _AssemblyName)
        {
            try
            {
                string description = "Book para almacenar los datos de las series y los folios.";
                CLS_BookInfo oBook = new CLS_BookInfo();
                // Folio numbering of the book starts at 1, both as the first folio and as the
                // current one.
                oBook.ActualFolio = 1;
                oBook.InitialFolio = 1;
                // LastUser is read from the global gUsuario.Login at call time, so the structure
                // records whoever is the current user then.
                oBook.LastUser = gUsuario.Login;
                oBook.Name = this.BookName;
                oBook.Description = "Series/Folios";
                // Header table name reuses BookName, so the two stay in step.
                oBook.HeaderTableName = this.BookName;
                oBook.Status = CLS_BookInfo.eStatus.ACTIVE;
                oBook.IsForModule = true;

                // The template gets fifteen fields in two sections, SectionType 'E' (nine fields,
                // RFC to OmitirFactura) and 'D' (six fields, ApprovalNumber to XmlFolios). All
                // fields sit at Coord_X 5; 'E' runs from Coord_Y 5 to 165 in steps of 20, while
                // 'D' runs from 65 to 185 with no field at 125.
                CLS_Template_Field_Collection templateFields = new CLS_Template_Field_Collection();
                CLS_Template_Fields templateField = new CLS_Template_Fields();

                // Each field starts from a fresh CLS_Template_Fields, so no setting carries over
                // from the previous field; properties left unassigned keep that class's defaults.
                templateField = new CLS_Template_Fields();
                templateField.Coord_X = 5;
                templateField.Coord_Y = 5;
                templateField.Description = "RFC";
                templateField.Documentation = "RFC usado para esta serie";
                templateField.FieldName = "RFC";
                templateField.FieldType = "TEXTO";
                templateField.isMandatory = true;
                templateField.Length = 20;
                templateField.Letter = "";
                templateField.Read_Only = false;
                templateField.SectionType = 'E';
                // TabIndex values never decrease down the list, from 0 to 50, and continue from
                // the 'E' fields into the 'D' fields.
                templateField.TabIndex = 0;
                templateField.Width = 112;
                templateFields.Add(templateField);

                templateField = new CLS_Template_Fields();
                templateField.Coord_X = 5;
                templateField.Coord_Y = 25;
                templateField.Description = "Tipo Operacion:";
                templateField.Documentation = "Tipo de operacion de la serie";
                templateField.FieldName = "OperationType";
                templateField.FieldType = "NUMERO";
                templateField.isMandatory = true;
                templateField.Length = 20;
                // Letters A to H are given, in this order, only to OperationType, NextFolio,
                // Active, BookId, ApprovalNumber, ApprovalYear, FirstFolio and LastFolio; every
                // other field has an empty Letter or none set.
                templateField.Letter = "A";
                templateField.Read_Only = false;
                templateField.SectionType = 'E';
                templateField.TabIndex = 5;
                templateField.Width = 112;
                templateFields.Add(templateField);

                templateField = new CLS_Template_Fields();
                templateField.Coord_X = 5;
                templateField.Coord_Y = 45;
                templateField.Description = "Serie";
                templateField.Documentation = "Serie";
                templateField.FieldName = "Series";
                templateField.FieldType = "TEXTO";
                templateField.isMandatory = true;
                templateField.Length = 10;
                templateField.Letter = "";
                templateField.Read_Only = false;
                templateField.SectionType = 'E';
                templateField.TabIndex = 10;
                templateField.Width = 112;
                templateFields.Add(templateField);

                templateField = new CLS_Template_Fields();
                templateField.Coord_X = 5;
                templateField.Coord_Y = 65;
                templateField.Description = "Sig. Folio";
                templateField.Documentation = "Siguente Folio a utilizar";
                // NextFolio sets no Length, unlike the NUMERO field OperationType, so it keeps the
                // class default.
                templateField.FieldName = "NextFolio";
                templateField.FieldType = "NUMERO";
                templateField.isMandatory = true;
                templateField.Letter = "B";
                templateField.Read_Only = false;
                templateField.SectionType = 'E';
                templateField.TabIndex = 15;
                templateField.Width = 112;
                templateFields.Add(templateField);

                templateField = new CLS_Template_Fields();
                templateField.Coord_X = 5;
                templateField.Coord_Y = 85;
                templateField.Description = "Activo";
                templateField.Documentation = "Indica si la serie esta activa";
                templateField.FieldName = "Active";
                templateField.FieldType = "SINO";
                templateField.isMandatory = true;
                templateField.Letter = "C";
                templateField.Read_Only = false;
                templateField.SectionType = 'E';
                templateField.TabIndex = 20;
                templateField.Width = 112;
                templateFields.Add(templateField);

                templateField = new CLS_Template_Fields();
                templateField.Coord_X = 5;
                templateField.Coord_Y = 105;
                templateField.Description = "BookId";
                templateField.Documentation = "Indica el numero de book asignado a la serie";
                templateField.FieldName = "BookId";
                templateField.FieldType = "NUMERO";
                templateField.isMandatory = true;
                templateField.Letter = "D";
                templateField.Read_Only = false;
                templateField.SectionType = 'E';
                templateField.TabIndex = 25;
                templateField.Width = 112;
                templateFields.Add(templateField);

                // IsRetencion sets neither Length nor Letter.
                templateField = new CLS_Template_Fields();
                templateField.Coord_X = 5;
                templateField.Coord_Y = 125;
                templateField.Description = "Es para Retenciones";
                templateField.Documentation = "Indica si la serie será para retenciones";
                templateField.FieldName = "IsRetencion";
                templateField.FieldType = "SINO";
                templateField.isMandatory = true;
                templateField.Read_Only = false;
                templateField.SectionType = 'E';
                templateField.TabIndex = 29;
                templateField.Width = 112;
                templateFields.Add(templateField);

                templateField = new CLS_Template_Fields();
                templateField.Coord_X = 5;
                templateField.Coord_Y = 145;
                templateField.Description = "Timbra Factura?";
                templateField.Documentation = "Indica si la factura será sellada";
                // TimbraFactura is typed TEXTO with Length 10, while the yes/no fields IsRetencion
                // and OmitirFactura use SINO.
                templateField.FieldName = "TimbraFactura";
                templateField.FieldType = "TEXTO";
                templateField.isMandatory = true;
                templateField.Length = 10;
                templateField.Letter = "";
                templateField.Read_Only = false;
                templateField.SectionType = 'E';
                templateField.TabIndex = 30;
                templateField.Width = 112;
                templateFields.Add(templateField);

                templateField = new CLS_Template_Fields();
                templateField.Coord_X = 5;
                templateField.Coord_Y = 165;
                templateField.Description = "Omitir Factura?";
                templateField.Documentation = "Indica si la factura podra ser Omitida al generar factura";
                templateField.FieldName = "OmitirFactura";
                templateField.FieldType = "SINO";
                templateField.isMandatory = true;
                templateField.Length = 10;
                templateField.Letter = "";
                templateField.Read_Only = false;
                templateField.SectionType = 'E';
                templateField.TabIndex = 31;
                // OmitirFactura is the only field given a DefaultValue, the string "0", and it
                // sets no Width.
                templateField.DefaultValue = Convert.ToString(0);
                templateFields.Add(templateField);

                templateField = new CLS_Template_Fields();
                templateField.Coord_X = 5;
                templateField.Coord_Y = 65;
                templateField.Description = "Numero Aprovacion";
                templateField.Documentation = "Numero de aprovacion SAT";
                templateField.FieldName = "ApprovalNumber";
                templateField.FieldType = "NUMERO";
                templateField.isMandatory = true;
                templateField.Letter = "E";
                templateField.Read_Only = false;
                // First field of section 'D'; its Y coordinates are laid out on their own,
                // starting again at 65 regardless of the 'E' fields above.
                templateField.SectionType = 'D';
                templateField.TabIndex = 31;
                templateField.Width = 112;
                templateFields.Add(templateField);

                templateField = new CLS_Template_Fields();
                templateField.Coord_X = 5;
                templateField.Coord_Y = 85;
                templateField.Description = "Año Aprobacion";
                templateField.Documentation = "Año de aporbacion de la serie";
                templateField.FieldName = "ApprovalYear";
                templateField.FieldType = "NUMERO";
                templateField.isMandatory = true;
                templateField.Letter = "F";
                templateField.Read_Only = false;
                templateField.SectionType = 'D';
                templateField.TabIndex = 32;
                templateField.Width = 112;
                templateFields.Add(templateField);

                templateField = new CLS_Template_Fields();
                templateField.Coord_X = 5;
                templateField.Coord_Y = 105;
                templateField.Description = "Folio Inicial";
                templateField.Documentation = "Indica el primer folio de la serie";
                templateField.FieldName = "FirstFolio";
                templateField.FieldType = "NUMERO";
                templateField.isMandatory = true;
                templateField.Letter = "G";
                templateField.Read_Only = false;
                templateField.SectionType = 'D';
                templateField.TabIndex = 35;
                templateField.Width = 112;
                templateFields.Add(templateField);

                templateField = new CLS_Template_Fields();
                templateField.Coord_X = 5;
                templateField.Coord_Y = 145;
                templateField.Description = "Folio Final";
                templateField.Documentation = "Indica el ultimo folio de la serie";
                templateField.FieldName = "LastFolio";
                templateField.FieldType = "NUMERO";
                templateField.isMandatory = true;
                templateField.Letter = "H";
                templateField.Read_Only = false;
                templateField.SectionType = 'D';
                templateField.TabIndex = 40;
                templateField.Width = 112;
                templateFields.Add(templateField);

                templateField = new CLS_Template_Fields();
                templateField.Coord_X = 5;
                templateField.Coord_Y = 165;
                templateField.Description = "Serial Key";
                templateField.Documentation = "Llave de activacion de la serie";
                templateField.FieldName = "SerialKey";
                templateField.FieldType = "TEXTO";
                templateField.isMandatory = true;
                // SerialKey and XmlFolios are the largest fields, with Length 500 and 1000 and
                // Width 400 instead of 112.
                templateField.Length = 500;
                templateField.Letter = "";
                templateField.Read_Only = false;
                templateField.SectionType = 'D';
                templateField.TabIndex = 45;
                templateField.Width = 400;
                templateFields.Add(templateField);

                templateField = new CLS_Template_Fields();
                templateField.Coord_X = 5;
                templateField.Coord_Y = 185;
                templateField.Description = "Archivo Folios";
                templateField.Documentation = "Archivo de Activacion de Folios";
                templateField.FieldName = "XmlFolios";
                templateField.FieldType = "TEXTO";
                templateField.isMandatory = true;
                templateField.Length = 1000;
                templateField.Letter = "";
                templateField.Read_Only = false;
                templateField.SectionType = 'D';
                templateField.TabIndex = 50;
                templateField.Width = 400;
                templateFields.Add(templateField);

                CLS_Template oTemplate = new CLS_Template();
                oTemplate.Description = oBook.Name;
                oTemplate.Fields = templateFields;
                // The template is stamped with TemplateVersion, so whatever reads it sees this
                // version alongside the field list.
                oTemplate.Version = TemplateVersion;

                // Bundles the caller's assembly name with the book, the description text and the
                // template.
                return new CLS_BookStructure(_AssemblyName, oBook, description, oTemplate);
            }
            catch (Exception ex)
            {
                // Only the message is carried into the new exception; the original exception type
                // and stack trace are not kept.
                string s = "GetSeriesBookStructure: " + ex.Message;
                Console.WriteLine(s);
                throw new Exception(s);
            }
        }
        #endregion

        #region Constants
        private const string LorvavexRequestFoliosMail = "folios@request.example";
        /// <summary>
        /// Public version string written into the template by GetSeriesBookStructure.
        /// </summary>
        public const string TemplateVersion = "4.4.5.1";
        #endregion
    }
}
