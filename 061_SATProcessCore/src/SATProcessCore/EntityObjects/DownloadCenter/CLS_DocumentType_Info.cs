/*
 * Describes a document type with its key, name, status, view id, log header and log detail text,
 * and its list of default schedules. Clone returns a copy that does not share that list.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace SATProcessCore.EntityObjects.DownloadCenter
{
    public class CLS_DocumentType_Info: ICloneable
    {
        public int Id { get; set; }
        public string DocumentKey { get; set; }
        public string Name { get; set; }
        public bool Status { get; set; }
        public int ViewId { get; set; }
        public string LogHeader { get; set; }
        public string LogDetail { get; set; }

        public List<CLS_DefaultDocumentTypeSchedules_Info> DefaultValues { get; set; }

        public object Clone()
        {
            // The shallow copy still shares the list reference, so the next step replaces it with
            // a new list of cloned schedules. A null list stays null, and each schedule's own day
            // arrays are still shared.
            CLS_DocumentType_Info rslt = MemberwiseClone() as CLS_DocumentType_Info;
            if (rslt.DefaultValues != null)
                rslt.DefaultValues = rslt.DefaultValues.Select(x => x.Clone() as CLS_DefaultDocumentTypeSchedules_Info).ToList();
            return rslt;
        }

        public class FieldName
        {
            public const string Id = "num_doc";
            public const string DocumentKey = "DocumentKey";
            public const string Name = "Name";
            public const string Status = "Status";
            public const string ViewId = "ViewId";
            public const string LogHeader = "LogHeader";
            public const string LogDetail = "LogDetail";
        }
    }
}
