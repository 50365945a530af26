using System.Windows.Forms;

using LORVAVEX.MINETRA;
using LORVAVEX.MINETRA.Satelites.AuditaNET;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.WinForms;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraEditors;

namespace AuditaNET.Forms
{
    public partial class xANC110312 : eBookGeneralRibbonForm
    {
        /// <summary>
        /// Settings for one migration run. As a struct it is copied on assignment and when passed
        /// by value, so a change made to a copy is not seen by the original; the business-layer
        /// fields are references, so those objects stay shared between copies.
        /// </summary>
        public struct GeneralSettings
        {
            public string OutputNameFormat;
            public string ReportNamegComprobante;
            public string ReportNamegRecibos;
            public string SatelliteName;
            public string IdZalbeno;
            /// <summary>
            /// Holds the migration kind as a plain int, so any value is accepted; nothing here ties
            /// it to SatelliteType.
            /// </summary>
            public int TipoMigracion;
            public bool ImportZalbeno;       // Permite que la aplicación haga la operacion de importar de espírit
            public bool ShowTaxes;           // Permite mostrar impuestos separados por columna
            public bool ShowTaxesDetail;     // Permite mostrar detalle de impuestos separados por columna
            public bool ShowTaxesSum;        // Muestra suma de impuestos y total por columna
            public CLS_GruposComprobantesBAL GruposBAL;
            public CLS_GruposNombresBAL GruposNombresBAL;
            public CLS_gMaestraBAL m_gMaestraBAL;
            public CLS_AgrupacionesBAL AgrupacionesBAL;
            public CLS_ComprobanteBAL ComprobanteBAL;
            public CLS_ReciboBAL ReciboBAL;
            public LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo.FieldNames FieldsMaestra;
        }

        /// <summary>
        /// One data source plus whether it was already queried, so each source is consulted at most
        /// once.
        /// </summary>
        public struct OrigenStruct
        {
            public string Nombre;         // Nombre del origen
            /// <summary>
            /// Being in a struct, setting this on a copy taken from a collection leaves the stored
            /// element unchanged.
            /// </summary>
            public bool Consultado;       // Informa si el origen ya se consultó para no volver a hacerlo
        }

        /// <summary>
        /// Values are fixed at 0 and 1, so they stay stable if stored or cast to int.
        /// </summary>
        public enum SatelliteType
        {
            Guardata = 0,
            AuditaNET = 1
        }
    }
}
