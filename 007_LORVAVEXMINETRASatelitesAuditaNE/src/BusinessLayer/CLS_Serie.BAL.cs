/*
 * Defines and reads the book that stores series and their folio data. The constructor sets
 * BookName, and GetSeriesBookStructure reads it as both the book name and its header table, so a
 * caller that changes BookName first gets a book under that name. GetSeriesBookStructure builds a
 * CLS_BookInfo header, a template of field definitions in two sections, 'E' and 'D', and wraps
 * both in a CLS_BookStructure for the given assembly. GetSeries only forwards to the data layer.
 */
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using System;
using System.Collections.Generic;
using LORVAVEX.EVRERA.GLOBAL;



namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    public class CLS_SerieBAL
    {

        /// <summary>
        /// Data-layer object created once in the constructor and reused by every GetSeries call.
        /// </summary>
        CLS_SerieDAL m_SerieDAl;

        /// <summary>
        /// Starts as "Aud_Series". GetSeriesBookStructure reads it on each call.
        /// </summary>
        public string BookName { get; set; }

        private const string LorvavexRequestFoliosMail = "request@folios.example";
        /// <summary>
        /// Stamped on the template built by GetSeriesBookStructure.
        /// </summary>
        public const string TemplateVersion = "4.4.5.1";

        public string ConnectionString { get; set; }

        public CLS_SerieBAL()
        {
            m_SerieDAl = new CLS_SerieDAL();
            this.BookName = "Aud_Series";
        }        

        /// <summary>
        /// Returns the series list from CLS_SerieDAL with no filtering or caching here.
        /// </summary>
        public List<CLS_SerieInfo> GetSeries()
        {
            return m_SerieDAl.GetSeries();
        }

        /// <summary>
        /// The structure is built fresh on each call from constants, BookName and the current
        /// login. Nothing is read from or written to storage here. The assembly name is passed
        /// straight to the CLS_BookStructure constructor.
        /// </summary>
        public CLS_BookStructure GetSeriesBookStructure(string _AssemblyName)
        {
            try
            {
                string strPrompt = "Book para almacenar los datos de las series y los folios.";

                CLS_BookInfo bookInfo = new CLS_BookInfo();
                // A new book starts with its initial and current folio counters both at 1.
                bookInfo.ActualFolio = 1;
                bookInfo.InitialFolio = 1;
                // Records the login currently held in gUsuario as the last user of the book.
                bookInfo.LastUser = gUsuario.Login;
                bookInfo.Name = BookName;
                bookInfo.Description = "Series/Folios";
                // The header table shares the book's name, so both follow BookName.
                bookInfo.HeaderTableName = this.BookName;
                bookInfo.Status = CLS_BookInfo.eStatus.Active;
                bookInfo.IsForModule = true;

                // Fields are added in display order. The Letter values A to H go, in that order,
                // to OperationType, NextFolio, Active, BookId, ApprovalNumber, ApprovalYear,
                // FirstFolio and LastFolio. The other fields get an empty Letter or none.
                CLS_Template_Field_Collection templateFieldCol = new CLS_Template_Field_Collection();

                CLS_Template_Fields tmpFld;

                // Section 'E' fields sit in one column at X = 5. Y steps by 20 from 5 to 165 and
                // TabIndex rises from 0 to 31, so adding a field in the middle means shifting the
                // ones after it.
                tmpFld = new CLS_Template_Fields();
                tmpFld.Coord_X = 5;
                tmpFld.Coord_Y = 5;
                tmpFld.Description = "RFC";
                tmpFld.Documentation = "RFC usado para esta serie";
                tmpFld.FieldName = "RFC";
                tmpFld.FieldType = "TEXTO";
                tmpFld.isMandatory = true;
                tmpFld.Length = 20;
                tmpFld.Letter = string.Empty;
                tmpFld.Read_Only = false;
                tmpFld.SectionType = 'E';
                tmpFld.TabIndex = 0;
                tmpFld.Width = 112;
                templateFieldCol.Add(tmpFld);

                tmpFld = new CLS_Template_Fields();
                tmpFld.Coord_X = 5;
                tmpFld.Coord_Y = 25;
                tmpFld.Description = "Tipo Operacion:";
                tmpFld.Documentation = "Tipo de operacion de la serie";
                tmpFld.FieldName = "OperationType";
                tmpFld.FieldType = "NUMERO";
                tmpFld.isMandatory = true;
                tmpFld.Length = 20;
                tmpFld.Letter = "A";
                tmpFld.Read_Only = false;
                tmpFld.SectionType = 'E';
                tmpFld.TabIndex = 5;
                tmpFld.Width = 112;
                templateFieldCol.Add(tmpFld);

                tmpFld = new CLS_Template_Fields();
                tmpFld.Coord_X = 5;
                tmpFld.Coord_Y = 45;
                tmpFld.Description = "Serie";
                tmpFld.Documentation = "Serie";
                tmpFld.FieldName = "Series";
                tmpFld.FieldType = "TEXTO";
                tmpFld.isMandatory = true;                
                tmpFld.Length = 10;
                tmpFld.Letter = string.Empty;
                tmpFld.Read_Only = false;
                tmpFld.SectionType = 'E';
                tmpFld.TabIndex = 10;
                tmpFld.Width = 112;
                templateFieldCol.Add(tmpFld);

                // Unlike OperationType, this NUMERO field sets no Length, and neither do the SINO
                // and other NUMERO fields below, except OmitirFactura.
                tmpFld = new CLS_Template_Fields();
                tmpFld.Coord_X = 5;
                tmpFld.Coord_Y = 65;
                tmpFld.Description = "Sig. Folio";
                tmpFld.Documentation = "Siguente Folio a utilizar";
                tmpFld.FieldName = "NextFolio";
                tmpFld.FieldType = "NUMERO";
                tmpFld.isMandatory = true;
                tmpFld.Letter = "B";
                tmpFld.Read_Only = false;
                tmpFld.SectionType = 'E';
                tmpFld.TabIndex = 15;
                tmpFld.Width = 112;
                templateFieldCol.Add(tmpFld);

                tmpFld = new CLS_Template_Fields();
                tmpFld.Coord_X = 5;
                tmpFld.Coord_Y = 85;
                tmpFld.Description = "Activo";
                tmpFld.Documentation = "Indica si la serie esta activa";
                tmpFld.FieldName = "Active";
                tmpFld.FieldType = "SINO";
                tmpFld.isMandatory = true;
                tmpFld.Letter = "C";
                tmpFld.Read_Only = false;
                tmpFld.SectionType = 'E';
                tmpFld.TabIndex = 20;
                tmpFld.Width = 112;
                templateFieldCol.Add(tmpFld);

                tmpFld = new CLS_Template_Fields();
                tmpFld.Coord_X = 5;
                tmpFld.Coord_Y = 105;
                tmpFld.Description = "BookId";
                tmpFld.Documentation = "Indica el numero de book asignado a la serie";
                tmpFld.FieldName = "BookId";
                tmpFld.FieldType = "NUMERO";
                tmpFld.isMandatory = true;
                tmpFld.Letter = "D";
                tmpFld.Read_Only = false;
                tmpFld.SectionType = 'E';
                tmpFld.TabIndex = 25;
                tmpFld.Width = 112;
                templateFieldCol.Add(tmpFld);

                tmpFld = new CLS_Template_Fields();
                tmpFld.Coord_X = 5;
                tmpFld.Coord_Y = 125;
                tmpFld.Description = "Es para Retenciones";
                tmpFld.Documentation = "Indica si la serie será para retenciones";
                tmpFld.FieldName = "IsRetencion";
                tmpFld.FieldType = "SINO";
                tmpFld.isMandatory = true;
                tmpFld.Read_Only = false;
                tmpFld.SectionType = 'E';
                tmpFld.TabIndex = 29;
                tmpFld.Width = 112;
                templateFieldCol.Add(tmpFld);


                // Although it holds a yes/no answer, this field is typed TEXTO with up to 10
                // characters instead of SINO like the neighbouring flags.
                tmpFld = new CLS_Template_Fields();
                tmpFld.Coord_X = 5;
                tmpFld.Coord_Y = 145;
                tmpFld.Description = "Timbra Factura?";
                tmpFld.Documentation = "Indica si la factura será sellada";
                tmpFld.FieldName = "TimbraFactura";
                tmpFld.FieldType = "TEXTO";
                tmpFld.isMandatory = true;
                tmpFld.Length = 10;
                tmpFld.Letter = string.Empty;
                tmpFld.Read_Only = false;
                tmpFld.SectionType = 'E';
                tmpFld.TabIndex = 30;
                tmpFld.Width = 112;
                templateFieldCol.Add(tmpFld);

                // This is the only field given a DefaultValue, the string "0" from
                // Convert.ToString(0). It is also the only field that sets no Width.
                tmpFld = new CLS_Template_Fields();
                tmpFld.Coord_X = 5;
                tmpFld.Coord_Y = 165;
                tmpFld.Description = "Omitir Factura?";
                tmpFld.Documentation = "Indica si la factura podra ser Omitida al generar factura";
                tmpFld.FieldName = "OmitirFactura";
                tmpFld.FieldType = "SINO";
                tmpFld.isMandatory = true;
                tmpFld.Length = 10;
                tmpFld.Letter = string.Empty;
                tmpFld.Read_Only = false;
                tmpFld.SectionType = 'E';
                tmpFld.TabIndex = 31;
                tmpFld.DefaultValue = Convert.ToString(0);
                templateFieldCol.Add(tmpFld);

                //Datos Fiscales
                tmpFld = new CLS_Template_Fields();
                tmpFld.Coord_X = 5;
                tmpFld.Coord_Y = 65;
                tmpFld.Description = "Numero Aprovacion";
                tmpFld.Documentation = "Numero de aprovacion SAT";
                tmpFld.FieldName = "ApprovalNumber";
                tmpFld.FieldType = "NUMERO";
                tmpFld.isMandatory = true;
                tmpFld.Letter = "E";
                tmpFld.Read_Only = false;
                tmpFld.SectionType = 'D';
                tmpFld.TabIndex = 31;
                tmpFld.Width = 112;
                templateFieldCol.Add(tmpFld);

                tmpFld = new CLS_Template_Fields();
                tmpFld.Coord_X = 5;
                tmpFld.Coord_Y = 85;
                tmpFld.Description = "Año Aprobacion";
                tmpFld.Documentation = "Año de aporbacion de la serie";
                tmpFld.FieldName = "ApprovalYear";
                tmpFld.FieldType = "NUMERO";
                tmpFld.isMandatory = true;
                tmpFld.Letter = "F";
                tmpFld.Read_Only = false;
                tmpFld.SectionType = 'D';
                tmpFld.TabIndex = 32;
                tmpFld.Width = 112;
                templateFieldCol.Add(tmpFld);

                tmpFld = new CLS_Template_Fields();
                tmpFld.Coord_X = 5;
                tmpFld.Coord_Y = 105;
                tmpFld.Description = "Folio Inicial";
                tmpFld.Documentation = "Indica el primer folio de la serie";
                tmpFld.FieldName = "FirstFolio";
                tmpFld.FieldType = "NUMERO";
                tmpFld.isMandatory = true;
                tmpFld.Letter = "G";
                tmpFld.Read_Only = false;
                tmpFld.SectionType = 'D';
                tmpFld.TabIndex = 35;
                tmpFld.Width = 112;
                templateFieldCol.Add(tmpFld);              

                tmpFld = new CLS_Template_Fields();
                tmpFld.Coord_X = 5;
                tmpFld.Coord_Y = 145;
                tmpFld.Description = "Folio Final";
                tmpFld.Documentation = "Indica el ultimo folio de la serie";
                tmpFld.FieldName = "LastFolio";
                tmpFld.FieldType = "NUMERO";
                tmpFld.isMandatory = true;
                tmpFld.Letter = "H";
                tmpFld.Read_Only = false;
                tmpFld.SectionType = 'D';
                tmpFld.TabIndex = 40;
                tmpFld.Width = 112;
                templateFieldCol.Add(tmpFld);

                // The two text fields below are the largest: 500 and 1000 characters, each shown
                // 400 wide instead of the 112 used elsewhere.
                tmpFld = new CLS_Template_Fields();
                tmpFld.Coord_X = 5;
                tmpFld.Coord_Y = 165;
                tmpFld.Description = "Serial Key";
                tmpFld.Documentation = "Llave de activacion de la serie";
                tmpFld.FieldName = "SerialKey";
                tmpFld.FieldType = "TEXTO";
                tmpFld.isMandatory = true;
                tmpFld.Length = 500;
                tmpFld.Letter = string.Empty;
                tmpFld.Read_Only = false;
                tmpFld.SectionType = 'D';
                tmpFld.TabIndex = 45;
                tmpFld.Width = 400;
                templateFieldCol.Add(tmpFld);

                tmpFld = new CLS_Template_Fields();
                tmpFld.Coord_X = 5;
                tmpFld.Coord_Y = 185;
                tmpFld.Description = "Archivo Folios";
                tmpFld.Documentation = "Archivo de Activacion de Folios";
                tmpFld.FieldName = "XmlFolios";
                tmpFld.FieldType = "TEXTO";
                tmpFld.isMandatory = true;
                tmpFld.Length = 1000;
                tmpFld.Letter = string.Empty;
                tmpFld.Read_Only = false;
                tmpFld.SectionType = 'D';
                tmpFld.TabIndex = 50;
                tmpFld.Width = 400;
                templateFieldCol.Add(tmpFld);

                var template = new CLS_Template();
                // The template carries the same description as the book name, so both follow
                // BookName.
                template.Description = bookInfo.Name;
                template.Fields = templateFieldCol;
                template.Version = CLS_SerieBAL.TemplateVersion;


                var bookStructure = new CLS_BookStructure(_AssemblyName, bookInfo, strPrompt, template);

                return bookStructure;
            } catch (Exception ex)
            {
                // The rethrown exception keeps only the message, prefixed with the method name,
                // and is also written to the console before being thrown.
                string strEx = "GetSeriesBookStructure: " + ex.Message;

                Console.WriteLine(strEx);

                throw new Exception(strEx);
            }            
        }

    }
}
