using AuditaNET.Components.Misc;
using AuditaNET.Forms.Documents;
using DevExpress.Utils;
using DevExpress.XtraBars;
using DevExpress.XtraBars.Ribbon;
using DevExpress.XtraEditors.Controls;
using Guardata.Components.Entities.AuditaNET.Entities;
using Guardata.Components.Logic;
using Guardata.Components.TransactionsAndResources;
using Guardata.Interface.Forms;
using Guardata.Interface.Forms.General;
using LORVAVEX.MINETRA.Adapters.Classes;
using LORVAVEX.MINETRA.MinetraLogic.ExportClasses;
using LORVAVEX.MINETRA.MinetraLogic.ServicesInfo;
using LORVAVEX.MINETRA.MinetraLogic.SingletonClasses;
using LORVAVEX.MINETRA.Consults;
using LORVAVEX.MINETRA.Entities;
using LORVAVEX.MINETRA.Entities.Classes;
using LORVAVEX.MINETRA.GraphicApproaches.Export;
using LORVAVEX.MINETRA.Helpers.Formulas;
using LORVAVEX.MINETRA.Interfaces.GraphicApproaches;
using LORVAVEX.MINETRA.Logic.ProcnasaStructure.ServicesInfo;
using LORVAVEX.MINETRA.Reportes;
using LORVAVEX.MINETRA.Reportes.Tester1;
using LORVAVEX.MINETRA.Resources;
using LORVAVEX.MINETRA.Security.Aspects;
using LORVAVEX.MINETRA.WinForms.Classes;
using LORVAVEX.MINETRA.WinForms.Classes.BaseClasses;
using System.Data.SqlClient;
using System.IO.Compression;
using System.Security.Cryptography;
using System.Web.Services;
using System.Xml.Serialization;
using System.Xml.XPath;

namespace AuditaNET.Forms
{
    public partial class xANC260111 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        /// <summary>
        /// Says which companion application a connected satellite module belongs to. Guardata is
        /// the security management product and AuditaNET is the audit product.
        /// </summary>
        public enum SatelliteType
        {
            /// <summary>
            /// Has the implicit value 0, so it is also the default of any unassigned SatelliteType
            /// field. Reordering or inserting members changes the stored numbers.
            /// </summary>
            Guardata,
            /// <summary>
            /// Has the implicit value 1.
            /// </summary>
            AuditaNET
        }
    }
}
