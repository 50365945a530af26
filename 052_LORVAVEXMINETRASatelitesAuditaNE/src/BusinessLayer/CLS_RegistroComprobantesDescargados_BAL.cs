using System;
using System.Collections.Generic;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    /// <summary>
    /// Business class of the log of the days whose CFDI were downloaded from the SAT (book RegistroDescargadosSAT),
    /// written from AuditaNET's download windows (xANC200012, xANC210011_NEW, xANC210013), over its data class, and from
    /// the installer (ChkAuditaNET), which creates its book from GetBookStructure.
    /// </summary>
    public class CLS_RegistroComprobantesDescargados_BAL
    {
        public const string TemplateVersion = "1.0.0.0";

        private readonly CLS_RegistroComprobantesDescargados_DAL RegistroDAL = new CLS_RegistroComprobantesDescargados_DAL();

        /// <summary>The book's header fields: the columns its data class reads and writes, with their kinds.</summary>
        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            string bookName = CLS_RegistroComprobantesDescargados_DAL.BookName;
            CLS_BookInfo BookInfo = new CLS_BookInfo
            {
                Name = bookName, Description = bookName, HeaderTableName = bookName, Status = CLS_BookInfo.eStatus.Active
            };
            CLS_Template template = new CLS_Template { Description = bookName, Version = TemplateVersion, Fields = new CLS_Template_Field_Collection() };
            string[,] fields =
            {
                { CLS_RegistroComprobantesDescargados.FielNames.Año, "NUMERO", "Año" },
                { CLS_RegistroComprobantesDescargados.FielNames.Mes, "NUMERO", "Mes" },
                { CLS_RegistroComprobantesDescargados.FielNames.Dia, "NUMERO", "Día" },
                { CLS_RegistroComprobantesDescargados.FielNames.Descargado, "NUMERO", "Descargado" },
                { CLS_RegistroComprobantesDescargados.FielNames.TotalComprobantes, "NUMERO", "Total" },
                { CLS_RegistroComprobantesDescargados.FielNames.FechaUltimoComprobante, "FECHA", "Fecha último comprobante" },
                { CLS_RegistroComprobantesDescargados.FielNames.SerieFolio, "TEXTO", "Serie y folio" },
                { CLS_RegistroComprobantesDescargados.FielNames.TipoComprobante, "TEXTO", "Tipo de comprobante" },
            };
            for (int i = 0; i < fields.GetLength(0); i++)
            {
                template.Fields.Add(new CLS_Template_Fields
                {
                    SectionType = 'E', FieldName = fields[i, 0], FieldType = fields[i, 1], Description = fields[i, 2],
                    Coord_X = 5, Coord_Y = 5 + 20 * i, Width = 112, TabIndex = 4 * (i + 1)
                });
            }
            return new CLS_BookStructure(AssemblyName, BookInfo, bookName, template);
        }

        public List<CLS_RegistroComprobantesDescargados> GetEntityObjectsByMesAño(int mes, int año)
        {
            return RegistroDAL.GetEntityObjectsByMesAño(mes, año);
        }

        /// <summary>The days between the two dates, of the kinds named (emitted, received).</summary>
        public List<CLS_RegistroComprobantesDescargados> GetEntityObjectsByFechaInicioFin(DateTime fhaInicio, DateTime fhaFin, string emitidos, string recibidos)
        {
            return RegistroDAL.GetEntityObjectsByFechaInicioYFin(fhaInicio, fhaFin, emitidos, recibidos);
        }

        /// <summary>A day not yet in the log (no id) is added, one already there is updated.</summary>
        public int save(CLS_RegistroComprobantesDescargados info)
        {
            return info.Id > 0 ? RegistroDAL.Update(info) : RegistroDAL.Insert(info);
        }
    }
}
