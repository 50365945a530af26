/*
 * Lists four named values; with no explicit numbers they run from 0 to 3 in declaration order.
 */
namespace SATProcessCore.EntityObjects.SATProcess
{
    public enum eMissingInvoiceType
    {
        Emitidos,
        Recibidos,
        Ambos,
        Ninguno
    }
}
