using System;
using System.Data;
using System.Linq;
using LORVAVEX.EVRERA;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using FieldNames = LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CLS_VisoresSATDataInfo.FieldNames;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    /// <summary>
    /// The queries made to the SAT's viewers (VisoresSATData_ENC): one document per viewer, direction, kind of CFDI,
    /// regime, year, payment method and fiscal legend, holding the cut-off and generation dates of its last answer.
    /// </summary>
    public class CLS_VisoresSATDataBAL
    {
        public const string BookName = "VisoresSATData_ENC";
        public const string TemplateVersion = "1.0.0.0";

        public string ConnectionString { get; set; } = GLOBAL.CONFIG?.SystemConnectionString;

        /// <summary>The fields that name a query, in the order FindAndSave compares them.</summary>
        private static readonly string[] KeyFields = { FieldNames.VisorTipo, FieldNames.FacturaDireccion, FieldNames.CFDITipo, FieldNames.Regimen, FieldNames.Ejercicio, FieldNames.MetodoDePago, FieldNames.ConLeyendaFiscalPODEBI };

        private static object[] Key(CLS_VisoresSATDataInfo Info)
        {
            return new object[] { Info.VisorTipo, Info.FacturaDireccion, Info.CFDITipo, Info.Regimen, Info.Ejercicio.ToString(), Info.MetodoDePago, Info.ConLeyendaFiscalPODEBI };
        }

        /// <summary>
        /// Writes the dates of Values on the document of the query Key (the same viewer, direction, kind, regime, year,
        /// payment method and legend; an empty one of these matches only an empty one), adding the document the first
        /// time. Returns its number.
        /// </summary>
        public int FindAndSave(CLS_VisoresSATDataInfo Key, CLS_VisoresSATDataInfo Values)
        {
            var book = new CLS_BookDataset(BookName, null, null, ConnectionString);
            object[] key = CLS_VisoresSATDataBAL.Key(Key);
            DataRow row = book.HeaderTable.Rows.Cast<DataRow>().FirstOrDefault(r =>
                Enumerable.Range(0, KeyFields.Length).All(i => Convert.ToString(r[KeyFields[i]]) == (Convert.ToString(key[i]) ?? "")));
            if (row == null)
            {
                row = book.HeaderTable.NewRow();
                for (int i = 0; i < KeyFields.Length; i++) row[KeyFields[i]] = key[i] ?? (object)DBNull.Value;
                book.HeaderTable.Rows.Add(row);
            }
            row[FieldNames.FechaDeCorte] = (object)Values.FechaDeCorte ?? DBNull.Value;
            row[FieldNames.FechaDeGeneracion] = (object)Values.FechaDeGeneracion ?? DBNull.Value;
            book.Update();
            return Convert.ToInt32(row[FieldNames.Id]);
        }

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            var fields = new CLS_Template_Field_Collection();
            string[] names = { FieldNames.VisorTipo, FieldNames.FacturaDireccion, FieldNames.CFDITipo, FieldNames.Regimen, FieldNames.Ejercicio, FieldNames.MetodoDePago,
                FieldNames.ConLeyendaFiscalPODEBI, FieldNames.FechaDeCorte, FieldNames.FechaDeGeneracion };
            for (int i = 0; i < names.Length; i++)
            {
                bool date = names[i] == FieldNames.FechaDeCorte || names[i] == FieldNames.FechaDeGeneracion;
                fields.Add(new CLS_Template_Fields
                {
                    FieldName = names[i],
                    Description = names[i],
                    Documentation = names[i],
                    FieldType = date ? "FECHA" : "TEXTO",
                    Length = date ? 0 : 250,
                    Letter = string.Empty,
                    SectionType = 'E',
                    Coord_X = 5,
                    Coord_Y = 5 + 20 * i,
                    TabIndex = 5 * i
                });
            }
            var book = new CLS_BookInfo
            {
                Name = BookName,
                Description = "Consultas a los visores del SAT",
                HeaderTableName = BookName,
                IsForModule = true,
                ActualFolio = 1,
                InitialFolio = 1,
                LastUser = GLOBAL.gUsuario?.Login
            };
            var template = new CLS_Template { Description = BookName, Fields = fields, Version = TemplateVersion };
            return new CLS_BookStructure(AssemblyName, book, "VisoresSAT", template);
        }
    }
}
