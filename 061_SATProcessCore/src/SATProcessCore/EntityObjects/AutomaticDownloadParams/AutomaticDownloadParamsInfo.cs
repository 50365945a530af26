/*
 * Holds the automatic download limits and division count as integers with an Id. The nested
 * constants give each property's column name.
 */
namespace SATProcessCore.EntityObjects.AutomaticDownloadParams
{
    public class AutomaticDownloadParamsInfo : IAutomaticDownloadParamsInfo
    {
        public int Id { get; set; }

        public int LimiteCfdi { get; set; }

        public int LimiteSolicitud { get; set; }

        public int TotalDivisiones { get; set; }

        public class FieldName
        {
            /// <summary>
            /// Id is stored in the NUM_DOC column, while the other constants repeat their property
            /// names.
            /// </summary>
            public const string Id = "NUM_DOC";

            public const string LimiteCfdi = "LimiteCfdi";

            public const string LimiteSolicitud = "LimiteSolicitud";

            public const string TotalDivisiones = "TotalDivisiones";
        }
    }
}
