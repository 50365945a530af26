/*
 * Describes a registered process: its id, module, name, description and the flags ISAUTO, SERVER0
 * and FORM. FieldNames gives the stored columns, with Id kept under NUM_DOC.
 */
using System;

namespace SATProcessCore.EntityObjects.Procesos
{
    public class CLS_LorvavexProcess_Info
    {
        public class FieldNames
        {
            public const String Id = "NUM_DOC";
            public const String PROCESSID = "PROCESSID";
            public const String MODULE = "MODULE";
            public const String NAME = "NAME";
            public const String DESCRIPTION = "DESCRIPTION";
            public const String ISAUTO = "ISAUTO";
            public const String SERVER0 = "SERVER0";
            public const String FORM = "FORM";
        }

        public Int32 Id { get; set; }
        public String PROCESSID { get; set; }
        public String MODULE { get; set; }
        public String NAME { get; set; }
        public String DESCRIPTION { get; set; }
        public Boolean ISAUTO { get; set; }
        public Boolean SERVER0 { get; set; }
        public Boolean FORM { get; set; }
        /// <summary>
        /// SERVER0IP and SERVER0PORT have no FieldNames entry, so these constants give them no
        /// column.
        /// </summary>
        public String SERVER0IP { get; set; }
        public Int32 SERVER0PORT { get; set; }
    }
}
