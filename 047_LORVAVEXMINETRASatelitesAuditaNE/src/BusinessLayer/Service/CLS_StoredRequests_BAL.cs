/*
 * Keeps the requests that are waiting for a reply, so that a reply can be matched by request Id to
 * its pending entry. Every method locks the list itself. This lets threads that send requests and
 * the thread that receives replies add, find and remove entries at the same time.
 */
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using System;
using System.Collections.Generic;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Service
{
    class CLS_StoredRequests_BAL
    {

        private List<CLS_StoredRequest_Info> StoredRequests = new List<CLS_StoredRequest_Info>();

        public void StoredRequestAdd(CLS_StoredRequest_Info StoredRequestInfo)
        {
            lock (this.StoredRequests)
            {
                if (this.StoredRequests == null)
                {
                    this.StoredRequests = new List<CLS_StoredRequest_Info>();
                }
                
                this.StoredRequests.Add(StoredRequestInfo);
            }
        }
        public void StoredRequestRemove(CLS_StoredRequest_Info storedRequestInfo)
        {
            lock (this.StoredRequests)
            {
                // Removing an entry that is not in the list does nothing.
                if (this.StoredRequests != null && this.StoredRequests.Count > 0 && this.StoredRequests.Contains(storedRequestInfo))
                    this.StoredRequests.Remove(storedRequestInfo);
            }
        }
        
        public void StoredRequestRemove(string RequestId)
        {
            lock (this.StoredRequests)
            {
                if (this.StoredRequests != null && this.StoredRequests.Count > 0)
                {
                    // Entries with no request or a blank Id never match, so a blank RequestId
                    // removes nothing. When Ids repeat, only the first match is removed.
                    CLS_StoredRequest_Info Item = this.StoredRequests.Find(delegate (CLS_StoredRequest_Info x) { return x.request != null && !string.IsNullOrWhiteSpace(x.request.Id) && x.request.Id == RequestId; });

                    if (Item != null)
                        this.StoredRequests.Remove(Item);
                }
            }
        }

        public CLS_StoredRequest_Info FindStoredRequestInfo(string RequestId)
        {
            lock (this.StoredRequests)
            {
                if (this.StoredRequests != null && this.StoredRequests.Count > 0)
                {
                    // With duplicate Ids, the entry added earliest is returned. An empty list or
                    // no match gives null.
                    return this.StoredRequests.Find(delegate (CLS_StoredRequest_Info x) { return x.request != null && !string.IsNullOrWhiteSpace(x.request.Id) && x.request.Id == RequestId; });
                }

                return null;
            }
        }
    }
}
