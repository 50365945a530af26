/*
 * Holds one row of counts for a local article and type, namely downloaded, deleted and a grand
 * total. Each is a plain property over a private field, and FieldNames gives their column names.
 */
namespace LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects
{
    public class CLS_BitacoraControl_LNDET_Info
    {
        private int iId;
        private string sArticuloLocal;
        private string sTipoLocal;
        private int iTOT_DescargadosLocal;
        private int iTOT_EliminadosLocal;
        private int iGranTotalLocal;

        public int Id { get => iId; set => iId = value; }
        public string ArticuloLocal { get => sArticuloLocal; set => sArticuloLocal = value; }
        public string TipoLocal { get => sTipoLocal; set => sTipoLocal = value; }
        public int TOT_DescargadosLocal { get => iTOT_DescargadosLocal; set => iTOT_DescargadosLocal = value; }
        public int TOT_EliminadosLocal { get => iTOT_EliminadosLocal; set => iTOT_EliminadosLocal = value; }
        /// <summary>
        /// Stored independently: nothing here derives it from the downloaded and deleted counts, so
        /// 10 downloaded and 2 deleted leave it at whatever value was assigned.
        /// </summary>
        public int GranTotalLocal { get => iGranTotalLocal; set => iGranTotalLocal = value; }

        /// <summary>
        /// Constantes con los nombres de los campos en la tabla
        /// </summary>
        public class FieldNames
        {
            /// <summary>
            /// The nested class is FieldNames here but FielNames in the list records, and this
            /// column is written Num_Doc instead of NUM_DOC.
            /// </summary>
            public const string Id = "Num_Doc";
            public const string ArticuloLocal = "ArticuloLocal";
            public const string TipoLocal = "TipoLocal";
            public const string TOT_DescargadosLocal = "TOT_DescargadosLocal";
            public const string TOT_EliminadosLocal = "TOT_EliminadosLocal";
            public const string GranTotalLocal = "GranTotalLocal";
        }

    }
}
