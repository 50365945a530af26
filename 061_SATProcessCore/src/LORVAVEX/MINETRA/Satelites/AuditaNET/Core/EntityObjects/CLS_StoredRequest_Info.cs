/*
 * Pairs a CLS_ServerZeroClient request with its response and keeps the request's Id in requestId.
 */
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects
{
    using LORVAVEX.EVRERA.BusinessLayer;

    public class CLS_StoredRequest_Info
    {
        #region - Attributes -

        private CLS_ServerZeroClient.Request m_request;

        #endregion - Attributes -

        #region - Properties -

        public string requestId { get; set; }
        /// <summary>
        /// The setter copies value.Id into requestId before storing the request, so the two stay in
        /// step and assigning null throws. requestId can still be set on its own.
        /// </summary>
        public CLS_ServerZeroClient.Request request
        {
            get { return this.m_request; }
            set
            {
                this.requestId = value.Id;
                this.m_request = value;
            }
        }
        public CLS_ServerZeroClient.Response response { get; set; }

        #endregion - Properties -
    }
}
