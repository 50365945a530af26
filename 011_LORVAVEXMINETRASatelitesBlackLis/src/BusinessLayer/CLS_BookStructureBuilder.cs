using System.Collections.Generic;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;

namespace LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer
{
    /// <summary>
    /// Builds the structure of one of this program's books (header fields only) in the layout the
    /// installer registers: one field a row, text fields unless typed otherwise.
    /// </summary>
    internal static class CLS_BookStructureBuilder
    {
        internal static CLS_BookStructure Build(string AssemblyName, string BookName, string Description, string Version, IEnumerable<string[]> Fields)
        {
            CLS_BookInfo bookInfo = new CLS_BookInfo
            {
                ActualFolio = 1,
                InitialFolio = 1,
                LastUser = LORVAVEX.EVRERA.GLOBAL.gUsuario != null ? LORVAVEX.EVRERA.GLOBAL.gUsuario.Login : string.Empty,
                Name = BookName,
                Description = Description,
                HeaderTableName = BookName,
                Status = CLS_BookInfo.eStatus.Closed
            };
            CLS_Template_Field_Collection fields = new CLS_Template_Field_Collection();
            int y = 5, tabIndex = 0;
            foreach (string[] f in Fields)
            {
                y += 20;
                tabIndex += 5;
                fields.Add(new CLS_Template_Fields
                {
                    FieldName = f[0],
                    Description = f[0],
                    FieldType = f.Length > 1 ? f[1] : "TEXTO",
                    Length = f.Length > 2 ? int.Parse(f[2]) : 255,
                    Coord_X = 5,
                    Coord_Y = y,
                    TabIndex = tabIndex,
                    Width = 112,
                    SectionType = 'E',
                    ActualizaChecka = true
                });
            }
            CLS_Template template = new CLS_Template { Description = BookName, Fields = fields, Version = Version };
            return new CLS_BookStructure(AssemblyName, bookInfo, Description, template);
        }

        internal static IEnumerable<string[]> Texts(params string[] Names)
        {
            foreach (string name in Names) yield return new[] { name };
        }
    }
}
