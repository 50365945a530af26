/*
 * Invoice direction: Emitidos (0) or Recibidos (1).
 */
namespace SATProcessCore.EntityObjects.SATProcess
{
    public enum eInvoiceType
    {
        Emitidos,
        Recibidos
    }
}
