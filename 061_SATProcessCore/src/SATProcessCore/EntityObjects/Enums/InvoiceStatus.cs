/*
 * Invoice state: InEffect (0) or Canceled (1).
 */
namespace SATProcessCore.EntityObjects.Enums
{
    public enum InvoiceStatus
    {
        InEffect,
        Canceled
    }
}
