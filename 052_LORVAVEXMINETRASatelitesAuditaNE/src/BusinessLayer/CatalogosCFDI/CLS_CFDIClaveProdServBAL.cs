using System.Data;
using LORVAVEX.EVRERA;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.CatalogosCFDI;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CatalogosCFDI
{
    /// <summary>
    /// The SAT's catalogue of product and service keys (c_ClaveProdServ) in AuditaNET's book of it (CLS_CFDIClaveProdServDAL):
    /// its book, its first records from the SAT's workbook and the index the lookups by key use.
    /// </summary>
    public class CLS_CFDIClaveProdServBAL
    {
        public const string TemplateVersion = "1.0.0.0";

        /// <summary>
        /// Replaces the book's documents by the keys and descriptions (its first two columns) of the SAT's workbook that
        /// Facturak's catalogue reads: claveprodserv.xlsx, downloaded from the Minetra data server into the working folder,
        /// or found there. They are written as the book engine numbers documents; CLS_CFDIClaveProdServDAL.VerifyData's
        /// SQL writes them without a document number, which the engine's header tables do not take.
        /// </summary>
        public void InsertDefaultRecords()
        {
            DataTable catalogue = new Facturak.Business.CLS_CFDIClaveProdServBAL().GetCatalogo();
            if (catalogue == null) return;
            var book = new CLS_BookDataset(CLS_CFDIClaveProdServDAL.m_BookName, null, null, null, null, false);
            foreach (DataRow document in book.HeaderTable.Rows) document.Delete();
            foreach (DataRow key in catalogue.Rows)
            {
                DataRow document = book.HeaderTable.NewRow();
                document["Clave"] = key[0];
                document["Descripcion"] = key[1];
                book.HeaderTable.Rows.Add(document);
            }
            book.Update();
        }

        public bool CreateClaveProductoServicioIndex()
        {
            return new CLS_CFDIClaveProdServDAL().CreateClaveProductoServicioIndex();
        }

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            var fields = new CLS_Template_Field_Collection();
            // the columns CLS_CFDIClaveProdServDAL writes and its help shows
            string[,] layout = { { "Clave", "Clave", "10" }, { "Descripcion", "Descripción", "500" }, { "EstimuloFranjaFronteriza", "Estímulo franja fronteriza", "10" } };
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
                    SectionType = 'E',
                    Coord_X = 5,
                    Coord_Y = 5 + 20 * i,
                    TabIndex = 5 * i
                });
            }
            var book = new CLS_BookInfo
            {
                Name = CLS_CFDIClaveProdServDAL.m_BookName,
                Description = "Catálogo de claves de productos y servicios del SAT",
                HeaderTableName = CLS_CFDIClaveProdServDAL.m_BookName,
                IsForModule = true,
                ActualFolio = 1,
                InitialFolio = 1,
                LastUser = GLOBAL.gUsuario?.Login
            };
            var template = new CLS_Template { Description = CLS_CFDIClaveProdServDAL.m_BookName, Fields = fields, Version = TemplateVersion };
            return new CLS_BookStructure(AssemblyName, book, "CatalogosCFDI", template);
        }
    }
}
