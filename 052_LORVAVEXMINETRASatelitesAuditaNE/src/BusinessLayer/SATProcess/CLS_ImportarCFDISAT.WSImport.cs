/*
 * Builds an in-memory table of import results keyed by UUID, tracks import progress, and sends a
 * web-service import to one of two import routines. AddRowToImported creates the table and its
 * schema on first use, so it must run before SetResultToImported, which uses dtImported without a
 * null check. Both methods write to the same shared dtImported table.
 */
using System;
using System.Data;

using MinetraCore;
using MinetraData;
using MinetraLogic;

using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EnumeratorTypes;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataAccessObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataAccessObjects.StoreProcedures;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Utils;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess
{
    partial class CLS_ImportarCFDISAT
    {
        public void AddRowToImported(LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo _MaestraInfo)
        {
            // The table is created lazily, so the first call to this method can also set up the
            // result table even when _MaestraInfo is null.
            if (dtImported == null)
            {
                dtImported = new System.Data.DataTable();
            }

            // The schema and the primary key are added only once, while the table has no columns.
            // This keeps repeated calls from adding duplicate columns.
            if (dtImported.Columns.Count == 0)
            {
                //Asignar columnas
                dtImported.Columns.Add(new DataColumn("UUID"                    , typeof(string)));
                dtImported.Columns.Add(new DataColumn("RFCEmisor"               , typeof(string)));
                dtImported.Columns.Add(new DataColumn("RazonSocialEmisor"       , typeof(string)));
                dtImported.Columns.Add(new DataColumn("RFCReceptor"             , typeof(string)));
                dtImported.Columns.Add(new DataColumn("RazonSocialReceptor"     , typeof(string)));
                dtImported.Columns.Add(new DataColumn("FechaEmision"            , typeof(DateTime)));
                dtImported.Columns.Add(new DataColumn("FechaTimbrado"           , typeof(DateTime)));
                dtImported.Columns.Add(new DataColumn("Total"                   , typeof(decimal)));
                dtImported.Columns.Add(new DataColumn("Origen"                  , typeof(string)));
                dtImported.Columns.Add(new DataColumn("TipoComprobante"         , typeof(string)));
                dtImported.Columns.Add(new DataColumn("Estado"                  , typeof(bool)));
                dtImported.Columns.Add(new DataColumn("Descargado"              , typeof(bool)));
                dtImported.Columns.Add(new DataColumn("Importado"               , typeof(bool)));
                dtImported.Columns.Add(new DataColumn("Resultado"               , typeof(string)));
                //Establecer la PK de la tabla
                dtImported.PrimaryKey = new DataColumn[] { dtImported.Columns["UUID"] };
            }

            // With a null argument, the method only makes sure the table and its schema exist.
            if (_MaestraInfo != null)
            {
                DataRow newRow = dtImported.NewRow();
                newRow["UUID"]                  = _MaestraInfo.uuid;
                newRow["RFCEmisor"]             = _MaestraInfo.RFCEmisor;
                newRow["RazonSocialEmisor"]     = _MaestraInfo.RazonSocialEmisor;
                newRow["RFCReceptor"]           = _MaestraInfo.RFCReceptor;
                newRow["RazonSocialReceptor"]   = _MaestraInfo.RazonSocialReceptor;
                newRow["FechaEmision"]          = _MaestraInfo.FechaFacturacion;
                newRow["FechaTimbrado"]         = _MaestraInfo.FechaTimbrado;
                newRow["Total"]                 = _MaestraInfo.Total;
                newRow["Origen"]                = _MaestraInfo.Origen;
                newRow["TipoComprobante"]       = _MaestraInfo.TipoComprobante;
                // Estado holds the opposite of Cancelado, so true means the document is active.
                newRow["Estado"]                = !_MaestraInfo.Cancelado;
                // A row added here records a document that was both downloaded and imported, with
                // result "OK".
                newRow["Descargado"]            = true;
                newRow["Importado"]             = true;
                newRow["Resultado"]             = "OK";
                // UUID is the primary key, so adding a second row with an existing UUID throws a
                // ConstraintException.
                dtImported.Rows.Add(newRow);
            }
        }

        /// <summary>
        /// Updates the row for _uuid if it exists, otherwise adds a row for it. The lookup works
        /// through the UUID primary key, which AddRowToImported sets up.
        /// </summary>
        public void SetResultToImported(string _uuid, string _mssg, bool _imported)
        {
            //Si no se encuentra el registro
            if (dtImported.Rows.Find(_uuid) == null)
            {
                // A new row holds only the UUID, flags and message, so the emitter, receiver, date
                // and total columns stay DBNull.
                DataRow newRow = dtImported.NewRow();
                newRow["UUID"]          = _uuid;
                newRow["Descargado"]    = true;
                newRow["Importado"]     = _imported;
                newRow["Resultado"]     = _mssg;
                dtImported.Rows.Add(newRow);
            }
            else
            {
                // BeginEdit and EndEdit wrap both field changes so they are committed together as
                // one row edit.
                dtImported.Rows.Find(_uuid).BeginEdit();
                dtImported.Rows.Find(_uuid)["Resultado"] = _mssg;
                dtImported.Rows.Find(_uuid)["Importado"] = _imported;
                dtImported.Rows.Find(_uuid).EndEdit();
            }
        }

        public void IncrementProgress()
        {
            ProgressCounter += ProgressAmount;
            // Progress is published only when the rounded value grows by at least one. For
            // example, with ProgressAmount 0.4, the counter goes 0.4, 0.8, 1.2, 1.6, and
            // ProgressImport becomes 1 at 0.8 and 2 at 1.6.
            if (Math.Round(ProgressCounter) - Math.Round(ProgressCounterBack) >= 1)
            {
                ProgressCounterBack = ProgressCounter;
                ProgressImport = (int)Math.Round(ProgressCounter);
            }
        }

        public string WS_Import()
        {
            // Overwrite decides the path: false runs the bulk import and true runs the overwrite
            // import, and the chosen routine's string is returned.
            if(!WSSolicitudInfo.Overwrite)
            {
                return WS_ImportBulk();
            }
            else
            {
                return WS_ImportOverwrite();
            }
        }
    }
}
