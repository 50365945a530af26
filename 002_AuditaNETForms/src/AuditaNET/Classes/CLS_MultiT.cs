/*
 * Declares a class holding only an empty parameterless constructor and no state.
 */
namespace AuditaNET.Classes
{
    class CLS_MultiT
    {
        public CLS_MultiT()
        {
        }
    }
}
