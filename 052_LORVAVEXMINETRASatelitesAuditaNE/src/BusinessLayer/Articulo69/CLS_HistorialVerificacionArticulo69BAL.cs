using System.Data;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Articulo69;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Articulo69;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69
{
    /// <summary>
    /// The log of the article 69 verifications (book of CLS_HistorialVerificacionArticulo69DAL, the columns it writes),
    /// written from the installer (ChkAuditaNET), which creates its book from GetBookStructure, and from the verification
    /// (CLS_Articulo69BAL), which saves each run's totals; the article 69 windows read the latest run of a list and the
    /// latest run kept in each branch's database.
    /// </summary>
    public class CLS_HistorialVerificacionArticulo69BAL
    {
        private readonly CLS_HistorialVerificacionArticulo69DAL DAL = new CLS_HistorialVerificacionArticulo69DAL();

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_SATBookBuilder.Build(AssemblyName, CLS_HistorialVerificacionArticulo69DAL.BookName, "Historial de verificaciones del artículo 69",
                "FechaVerificacion:FECHA", "TotalVericacion:NUMERO", "CantidadEncontrados:NUMERO", "CantidadRFCProveedores:NUMERO",
                "TotalComprobantesProveedores:NUMERO", "MontoTotalProveedores:NUMERO", "CantidadRFCClientes:NUMERO", "TotalComprobantesClientes:NUMERO",
                "MontoTotalClientes:NUMERO", "TotalComprobantes:NUMERO", "MontoTotalFacturas:NUMERO", "Articulo", "Message", "Accion");
        }

        /// <summary>A run without id is added, one with id updated.</summary>
        public int Save(CLS_HistorialVerificacionArticulo69Info Info)
        {
            return Info.Id > 0 ? DAL.Update(Info) : DAL.Insert(Info);
        }

        /// <summary>The latest run of a list ("69", "69B"), or null.</summary>
        public CLS_HistorialVerificacionArticulo69Info GetLasHistorial(string Articulo)
        {
            return DAL.GetLastHistorial(Articulo);
        }

        /// <summary>The latest run of a list kept in a branch's database, with the branch's company and division.</summary>
        public DataTable GetHistorialSucursales(string ConexionSucursales, string Empresa, string Division, string Articulo)
        {
            return DAL.GetHistorialSucursales(ConexionSucursales, Empresa, Division, Articulo);
        }
    }
}
