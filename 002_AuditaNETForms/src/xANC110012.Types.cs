/*
 * Declares types nested in the form: a settings struct of names, flags and business-layer objects,
 * a name-and-flag struct, and a two-value satellite enum.
 */
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.WinForms;

namespace AuditaNET.Forms
{
    public partial class xANC110012 : eBookGeneralRibbonForm
    {
        #region Datos y Estructuras

        /// <summary>
        /// Being a struct, it is copied on assignment, so changing a field on a copy leaves the
        /// original unchanged.
        /// </summary>
        public struct GeneralSettings
        {
            public string OutputNameFormat;
            public string ReportNamegComprobante;
            public string ReportNamegRecibos;
            public string SatelliteName;
            public string IdZalbeno;
            public int TipoMigracion;
            public bool ImportZalbeno;
            public bool ShowTaxes;
            public bool ShowTaxesDetail;
            public bool ShowTaxesSum;
            public CLS_GruposComprobantesBAL GruposBAL;
            public CLS_GruposNombresBAL GruposNombresBAL;
            public CLS_gMaestraBAL m_gMaestraBAL;
            public CLS_AgrupacionesBAL AgrupacionesBAL;
            public CLS_gComprobanteBAL ComprobanteBAL;
            public CLS_ReciboBAL ReciboBAL;
            public CLS_gMaestraInfo.FieldNames FieldsMaestra;
        }

        /// <summary>
        /// A default instance has a null Nombre and Consultado set to false.
        /// </summary>
        public struct OrigenStruct
        {
            public string Nombre;
            public bool Consultado;
        }

        /// <summary>
        /// With no explicit values the members take 0 and 1, so a default SatelliteType is
        /// Guardata.
        /// </summary>
        public enum SatelliteType
        {
            Guardata,
            AuditaNET
        }

        #endregion
    }
}
