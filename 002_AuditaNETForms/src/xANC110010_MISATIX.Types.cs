/*
 * Declares types nested in the form: an enum naming two satellite kinds, a settings struct
 * grouping business-layer objects with report names, import options and tax display flags, and a
 * small struct pairing a name with a consulted flag.
 */
using System.Windows.Forms;

using DevExpress.XtraBars;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Grid.ViewInfo;
using DevExpress.XtraPrinting;

using LORVAVEX.MINETRA;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.Satelites.Guardata.Core;

using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;

namespace AuditaNET.Forms
{
    public partial class xANC110010_MISATIX : eBookGeneralRibbonForm
    {
        /// <summary>
        /// Guardata is the first member, so it has the value 0 and is what a default SatelliteType
        /// holds.
        /// </summary>
        public enum SatelliteType
        {
            Guardata,
            AuditaNET
        }

        /// <summary>
        /// As a struct, GeneralSettings is copied on assignment and when passed by value, so
        /// changing a field on a copy leaves the original unchanged.
        /// </summary>
        public struct GeneralSettings
        {
            public CLS_GruposComprobantesBAL GruposBAL;
            public CLS_GruposNombresBAL GruposNombresBAL;
            public CLS_gMaestraBAL m_gMaestraBAL;
            public CLS_AgrupacionesBAL AgrupacionesBAL;
            public CLS_gMaestraInfo.FieldNames FieldsMaestra;
            public CLS_gComprobanteBAL ComprobanteBAL;
            public CLS_ReciboBAL ReciboBAL;

            public string OutputNameFormat;

            public string ReportNamegComprobante;
            public string ReportNamegRecibos;
            public string SatelliteName;
            public string IdZalbeno;
            public int TipoMigracion;
            public bool ImportZalbeno;

            /// <summary>
            /// In a default-initialized GeneralSettings all three tax flags start as false.
            /// </summary>
            public bool ShowTaxes;
            public bool ShowTaxesDetail;
            public bool ShowTaxesSum;
        }

        /// <summary>
        /// A default OrigenStruct has a null Nombre and Consultado set to false.
        /// </summary>
        public struct OrigenStruct
        {
            public string Nombre;
            public bool Consultado;
        }
    }
}
