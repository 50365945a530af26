/*
 * Lists three named values, implicitly numbered 0 to 2; the trailing comma adds no member.
 */
namespace SATProcessCore.EntityObjects.SATProcess
{
    public enum eValidationType
    {
        Metadatos,
        SATCFDIDiario,
        Ambos,
    }
}
