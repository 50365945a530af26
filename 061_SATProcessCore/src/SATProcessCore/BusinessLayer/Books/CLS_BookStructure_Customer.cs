/*
 * Builds the definition of a customer invoice-volume book: GetBookStructure fills a CLS_BookInfo,
 * wraps the field list from GetTemplateFields in a CLS_Template, and returns both inside a
 * CLS_BookStructure for the given assembly name. GetTemplateFields creates eight fields in a fixed
 * order. Three are required: ProjectId, Rfc and Nombre. Five are optional numeric average fields,
 * and their names match the ICustomer and IAverage properties. Both methods write any exception
 * message to the console and then throw a new plain Exception with that same message, so callers
 * receive the base Exception type.
 */
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using System;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;

namespace SATProcessCore.BusinessLayer.Books
{
    public class CLS_BookStructure_Customer
    {
        /// <summary>
        /// One constant serves as the book name, the header table name and the template
        /// description. The detail table name appends "DET", giving "customersInvoicesVolumenDET".
        /// </summary>
        public const string BookName = "customersInvoicesVolumen";

        /// <summary>
        /// Instance field copied into the template Version on each call to GetBookStructure, so
        /// changing it beforehand changes the version that is produced.
        /// </summary>
        public string TemplateVersion = "1.0.0.0";

        /// <summary>
        /// AssemblyName is passed to the CLS_BookStructure constructor unchanged. The template
        /// fields are rebuilt on each call, not cached.
        /// </summary>
        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {

            try
            {
                CLS_BookInfo Book = new CLS_BookInfo
                {
                    Name = BookName,
                    Description = "Book para registro de volumen de facturación  de clientes",
                    HeaderTableName = BookName,
                    DetailTableName = BookName + "DET",
                    IsForModule = true,
                    Status = CLS_BookInfo.eStatus.Active
                };



                // Calls GetTemplateFields here, so any failure while building fields is caught and
                // rethrown by this method's catch as well.
                CLS_Template template = new CLS_Template
                {
                    Version = this.TemplateVersion,
                    Description = BookName,
                    Fields = GetTemplateFields()
                };

                return new CLS_BookStructure(AssemblyName, Book, "Book para registro de productos", template);
            }
            catch (Exception ex)
            {
                Console.WriteLine("CLS_BookStructureCustomer -> GetBookStructure: " + ex.Message);
                // Only the message text survives the rethrow, because a new Exception is built
                // from ex.Message.
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Returns a new collection on each call, with fields added in display order. Every field
        /// uses section type 'E'.
        /// </summary>
        public CLS_Template_Field_Collection GetTemplateFields()
        {
            try
            {
                // The same tpField variable is reassigned to a fresh CLS_Template_Fields before
                // each Add, so every entry in the collection is a separate object.
                CLS_Template_Field_Collection Fields = new CLS_Template_Field_Collection();

                CLS_Template_Fields tpField = new CLS_Template_Fields();
                tpField.SectionType = char.Parse("E");
                tpField.FieldType = "NUMERO";
                tpField.FieldName = "ProjectId";
                tpField.Description = "ProjectId";
                tpField.Coord_X = 5;
                // Coord_Y advances by 21 per field: 5, 26, 47, 68, 89, 110, 131. The last field
                // jumps to 194, which skips two 21-unit rows (152 and 173).
                tpField.Coord_Y = 5;
                tpField.Length = 50;
                tpField.Width = 112;
                tpField.TabIndex = 0;
                tpField.isMandatory = true;
                Fields.Add(tpField);

                tpField = new CLS_Template_Fields();
                tpField.SectionType = char.Parse("E");
                tpField.FieldType = "TEXTO";
                tpField.FieldName = "Rfc";
                tpField.Description = "Rfc";
                tpField.Coord_X = 5;
                tpField.Coord_Y = 26;
                tpField.Length = 50;
                tpField.Width = 112;
                tpField.TabIndex = 0;
                tpField.isMandatory = true;
                Fields.Add(tpField);

                tpField = new CLS_Template_Fields();
                tpField.SectionType = char.Parse("E");
                tpField.FieldType = "TEXTO";
                tpField.FieldName = "Nombre";
                tpField.Description = "Nombre";
                tpField.Coord_X = 5;
                tpField.Coord_Y = 47;
                // Nombre gets Length 500, while ProjectId and Rfc use 50.
                tpField.Length = 500;
                tpField.Width = 112;
                tpField.TabIndex = 4;
                tpField.isMandatory = true;
                Fields.Add(tpField);

                tpField = new CLS_Template_Fields();
                tpField.SectionType = char.Parse("E");
                tpField.FieldType = "NUMERO";
                tpField.FieldName = "PromedioConfiguradoEmitido";
                tpField.Description = "Promedio Configurado Emitido";
                tpField.Coord_X = 5;
                tpField.Coord_Y = 68;
                // The numeric average fields set Letter instead of Length. They use A to D here
                // and G for TipoPromedio, with E and F not assigned in this list.
                tpField.Letter = "A";
                tpField.Width = 112;
                tpField.TabIndex = 8;
                // The five average fields are optional, which matches the nullable double? and
                // int? properties in IAverage. The first three fields are required.
                tpField.isMandatory = false;
                Fields.Add(tpField);

                tpField = new CLS_Template_Fields();
                tpField.SectionType = char.Parse("E");
                tpField.FieldType = "NUMERO";
                tpField.FieldName = "PromedioConfiguradoRecibido";
                tpField.Description = "Promedio Configurado Recibido";
                tpField.Coord_X = 5;
                tpField.Coord_Y = 89;
                tpField.Letter = "B";
                tpField.Width = 112;
                tpField.TabIndex = 8;
                tpField.isMandatory = false;
                Fields.Add(tpField);

                tpField = new CLS_Template_Fields();
                tpField.SectionType = char.Parse("E");
                tpField.FieldType = "NUMERO";
                tpField.FieldName = "PromedioCalculadoEmitido";
                tpField.Description = "Promedio Calculado Emitido";
                tpField.Coord_X = 5;
                tpField.Coord_Y = 110;
                tpField.Letter = "C";
                tpField.Width = 112;
                tpField.TabIndex = 8;
                tpField.isMandatory = false;
                Fields.Add(tpField);

                tpField = new CLS_Template_Fields();
                tpField.SectionType = char.Parse("E");
                tpField.FieldType = "NUMERO";
                tpField.FieldName = "PromedioCalculadoRecibido";
                tpField.Description = "Promedio Calculado Recibido";
                tpField.Coord_X = 5;
                tpField.Coord_Y = 131;
                tpField.Letter = "D";
                tpField.Width = 112;
                tpField.TabIndex = 8;
                tpField.isMandatory = false;
                Fields.Add(tpField);

                tpField = new CLS_Template_Fields();
                tpField.SectionType = char.Parse("E");
                tpField.FieldType = "NUMERO";
                tpField.FieldName = "TipoPromedio";
                tpField.Description = "Tipo Promedio";
                tpField.Coord_X = 5;
                // Coord_Y 194 breaks the 21-step spacing of the earlier fields.
                tpField.Coord_Y = 194;
                tpField.Letter = "G";
                tpField.Width = 112;
                tpField.TabIndex = 8;
                tpField.isMandatory = false;
                Fields.Add(tpField);

                return Fields;
            }
            catch (Exception ex)
            {
                // Same log-then-rethrow pattern as GetBookStructure. The method name is included
                // in the console message to show where the failure happened.
                Console.WriteLine("CLS_BookStructureCustomer -> GetTemplateFields: " + ex.Message);

                throw new Exception(ex.Message);
            }

        }
    }
}
