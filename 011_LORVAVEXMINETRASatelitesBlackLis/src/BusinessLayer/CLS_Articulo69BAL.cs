using System.Data;
using System.Data.SqlClient;
using System.Text;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects;

namespace LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer
{
    /// <summary>
    /// Business layer of the article 69 list (taxpayers with unpaid or cancelled obligations); the
    /// work is CLS_Articulo69DAL's.
    /// </summary>
    public class CLS_Articulo69BAL
    {
        public const string BookName = "RFCArticulo69";
        public const string TemplateVersion = "4.2.1.8";
        private readonly CLS_Articulo69DAL DAL = new CLS_Articulo69DAL();

        /// <summary>True while installing: the book takes the fixed layout.</summary>
        public bool CHK { get; set; }

        public int AlaterBook69() { return DAL.AlaterBook69(); }

        public void VerifyDefaultProceduresA69(bool FromCHK) { DAL.VerifyDefaultProceduresA69(FromCHK); }

        public DataTable LoadGridIndidualA69(CLS_Enums_Info.OriginType Origen, CLS_Enums_Info.LoadType Verificar, SqlConnection Connection)
        {
            return DAL.LoadGridIndidualA69(Origen, Verificar, Connection);
        }

        public DataTable LoadGridGeneralA69(CLS_Enums_Info.LoadType Verificar, CLS_Enums_Info.VerificationType TipoVerificacion, CLS_Enums_Info.OriginType Origen, SqlConnection Connection)
        {
            return DAL.LoadGridGeneralA69(Verificar, TipoVerificacion, Origen, Connection);
        }

        public DataTable InsertBookA69(CLS_Enums_Info.OriginType Origen, string Usuario, SqlConnection Connection)
        {
            return DAL.InsertBookA69(Origen, Usuario, Connection);
        }

        public DataTable LoadConcentradoXDivisionA69(CLS_Enums_Info.TotalInvoices TotalFacturas, CLS_Enums_Info.InvoicesModule Modulo, CLS_Enums_Info.OriginType OriginType, string Division, string DivisionOrigen, string Empresa, CLS_Enums_Info.ConcentratedReport Detalles, string Connection)
        {
            return DAL.LoadConcentradoXDivisionA69(TotalFacturas, Modulo, OriginType, Division, DivisionOrigen, Empresa, Detalles, Connection);
        }

        /// <summary>The summary text of one verification, as the 69-B one.</summary>
        public string GetPlantillaArticulo69(int IdBitacora)
        {
            CLS_HistorialVerificacionArticulo69Info h = new CLS_HistorialVerificacionArticulo69BAL().GetEntityObject(IdBitacora);
            StringBuilder Template = new StringBuilder();
            Template.AppendLine();
            Template.AppendLine("*************************************************");
            Template.AppendLine("         Análisis de información del SAT         ");
            Template.AppendLine(string.Format("                        [{0}]                    ", h.FechaVerificacion));
            Template.AppendLine();
            Template.AppendLine(string.Format("   Total de clientes y proveedores verificados: {0}", h.TotalVericacion));
            Template.AppendLine(string.Format("      RFCs encontrados en la lista negra: {0}", h.CantidadEncontrados));
            Template.AppendLine(string.Format("                   Clientes a Notificar: {0}", h.CantidadRFCClientes));
            Template.AppendLine(string.Format("                   Proveedores a Notificar: {0}", h.CantidadRFCProveedores));
            Template.AppendLine();
            Template.AppendLine(h.Message + "");
            return Template.ToString();
        }

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_BookStructureBuilder.Build(AssemblyName, BookName, "A continuación se muestra información obtenida del SAT, para su identificación ", TemplateVersion,
                CLS_BookStructureBuilder.Texts("RFC", "RazonSocial", "Tipo", "Persona", "FechaInicial", "FechaPublicacion", "Monto", "Motivo", "EntidadFederativa"));
        }
    }
}
