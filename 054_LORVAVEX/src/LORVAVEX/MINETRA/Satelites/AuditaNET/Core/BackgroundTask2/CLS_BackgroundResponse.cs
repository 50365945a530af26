/*
 * Carries one CLS_BackgroundResponseInfo as the argument that CLS_BackgroundCallBack.FireEvent
 * passes to GralCallBack handlers; the reference is set once in the constructor and read through
 * Response, while the info's own properties stay settable.
 */
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BackgroundTask2
{
    public class CLS_BackgroundResponse
    {
        #region Readonlys
        private readonly CLS_BackgroundResponseInfo ResponseInfo;
        #endregion

        #region Constructors
        public CLS_BackgroundResponse(CLS_BackgroundResponseInfo _Response)
        {
            ResponseInfo = _Response;
        }
        #endregion

        #region Properties
        public CLS_BackgroundResponseInfo Response
        {
            get { return ResponseInfo; }
        }
        #endregion
    }
}
