using LORVAVEX.EVRERA;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.CatalogosCFDI;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CatalogosCFDI
{
    /// <summary>
    /// The SAT's catalogue of CFDI uses (c_UsoCFDI): its book, one document per use with the regimes of the receivers
    /// that may use it as its lines, and its import from the SAT's workbook (CLS_CFDIUsoCfdiDAL).
    /// </summary>
    public class CLS_CFDIUsoCfdiBAL
    {
        public const string TemplateVersion = "1.0.0.0";

        /// <summary>Fills the book from the SAT's workbook, replacing what it held.</summary>
        public void ImportFromExcel()
        {
            new CLS_CFDIUsoCfdiDAL().InsertByExcelData();
        }

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            var fields = new CLS_Template_Field_Collection();
            // the columns CLS_CFDIUsoCfdiDAL fills: the use and its kinds of person (header), the receiver's regimes (lines)
            string[,] layout = {
                { "Clave", "Uso CFDI", "10", "E" }, { "Descripcion", "Descripción", "250", "E" }, { "Fisica", "Persona física", "10", "E" },
                { "Moral", "Persona moral", "10", "E" }, { "ClaveRegimenFiscal", "Régimen fiscal", "10", "D" }, { "DescRegimenFiscal", "Descripción del régimen", "250", "D" } };
            for (int i = 0; i < layout.GetLength(0); i++)
            {
                fields.Add(new CLS_Template_Fields
                {
                    FieldName = layout[i, 0],
                    Description = layout[i, 1],
                    Documentation = layout[i, 1],
                    FieldType = "TEXTO",
                    Length = int.Parse(layout[i, 2]),
                    Letter = string.Empty,
                    SectionType = layout[i, 3][0],
                    Coord_X = 5,
                    Coord_Y = 5 + 20 * i,
                    TabIndex = 5 * i
                });
            }
            var book = new CLS_BookInfo
            {
                Name = CLS_CFDIUsoCfdiDAL.BookName,
                Description = "Catálogo de usos de CFDI del SAT",
                HeaderTableName = CLS_CFDIUsoCfdiDAL.BookName,
                DetailTableName = CLS_CFDIUsoCfdiDAL.BookNameDet,
                IsForModule = true,
                ActualFolio = 1,
                InitialFolio = 1,
                LastUser = GLOBAL.gUsuario?.Login
            };
            var template = new CLS_Template { Description = CLS_CFDIUsoCfdiDAL.BookName, Fields = fields, Version = TemplateVersion };
            return new CLS_BookStructure(AssemblyName, book, "CatalogosCFDI", template);
        }
    }
}
