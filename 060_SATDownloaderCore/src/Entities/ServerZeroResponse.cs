/*
 * Reply returned to the server caller. CLS_Execute sets only OK, Description and Data, leaving Id,
 * RequestId and ResponseDate at defaults.
 */
using System;

namespace SATDownloaderCore.Entities
{
    public class ServerZeroResponse
    {
        public ServerZeroResponse() { }

        public string Id { get; set; }
        public string RequestId { get; set; }
        public bool OK { get; set; }
        public string Description { get; set; }
        public string Data { get; set; }
        public DateTime ResponseDate { get; set; }
    }
}
