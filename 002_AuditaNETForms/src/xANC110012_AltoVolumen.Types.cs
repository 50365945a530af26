/*
 * Declares nested types for the partial form class: a settings struct bundling business-layer
 * object references with naming and display options, a struct pairing a name with a queried flag,
 * and an enum of two satellite kinds.
 */
using DevExpress.Printing.Preview;
using System;
using System.Windows.Forms;
using ClosedXML.Excel;
using DevExpress.Utils;
using DevExpress.XtraBars;
using DevExpress.XtraGrid.Columns;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using System.IO.Compression;
using DevExpress.XtraEditors;



namespace AuditaNET.Forms
{
    public partial class xANC110012_AltoVolumen : eBookGeneralRibbonForm 
    {
        /// <summary>
        /// As a struct, GeneralSettings is copied on assignment or passing, so copies share the
        /// same business-layer objects but get their own strings, numbers and flags; a default
        /// instance has null references, zero and false.
        /// </summary>
        public struct GeneralSettings
        {
            // INICIO Parámetro para acceso a campos de control.
            public LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_GruposComprobantesBAL   GruposBAL;
            public LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_GruposNombresBAL        GruposNombresBAL;
            public LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gMaestraBAL             m_gMaestraBAL;                 // Maestro de Comprobantes.
            public LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_AgrupacionesBAL         AgrupacionesBAL;
            public LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gComprobanteBAL         ComprobanteBAL;
            public LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_ReciboBAL               ReciboBAL;
            public LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo.FieldNames FieldsMaestra;
            public string       OutputNameFormat;
            public string       ReportNamegComprobante;
            public string       ReportNamegRecibos   ;
            public string       SatelliteName        ;
            public string       IdZalbeno            ;
            public int          TipoMigracion        ;
            public bool         ImportZalbeno        ;
            public bool ShowTaxes;
            public bool ShowTaxesDetail;
            public bool ShowTaxesSum;

            // FIN Parámetro para acceso a campos de control.
        }
        /// <summary>
        /// Consultado is false in a default instance, and setting it on a copy leaves the original
        /// unchanged.
        /// </summary>
        public struct OrigenStruct
        {
            public string        Nombre;
            public bool          Consultado;
        }
        #region Enum
        /// <summary>
        /// With no explicit values, Guardata is 0 and AuditaNET is 1, so a default-initialized
        /// field of this type holds Guardata.
        /// </summary>
        public enum SatelliteType
        {
            Guardata,
            AuditaNET
        }
        #endregion Enum
    }
}
