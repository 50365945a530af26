// Stand-in for the Scisa eFact SDK's Scisa.eFact.BusinessObjects.ComprobanteTipoDeComprobante, written from this project's callers.
namespace Scisa.eFact.BusinessObjects
{
    public enum ComprobanteTipoDeComprobante { ingreso, egreso }
}
