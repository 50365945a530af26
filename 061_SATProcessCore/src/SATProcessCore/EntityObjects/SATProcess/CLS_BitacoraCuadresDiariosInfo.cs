/*
 * Logs one daily reconciliation download for a project: the download date, the response message
 * and an integer status. FieldNames gives the database column names, and FormField gives the
 * display labels.
 */
using System;

namespace SATProcessCore.EntityObjects.SATProcess
{
    public class CLS_BitacoraCuadresDiariosInfo
    {
        public int ID { get; set; }
        public int ProjectID { get; set; }
        public DateTime FechaDescarga { get; set; }
        public string MsgRespuesta { get; set; }
        /// <summary>
        /// Estatus is a plain int, and nothing in this type limits its values.
        /// </summary>
        public int Estatus { get; set; }

        public class FieldNames
        {
            /// <summary>
            /// ID maps to the NUM_DOC column, while its FormField label is plain ID.
            /// </summary>
            public const string ID = "NUM_DOC";
            public const string ProjectID = "ProjectID";
            public const string FechaDescarga = "FechaDescarga";
            public const string MsgRespuesta = "MsgRespuesta";
            public const string Estatus = "Estatus";
        }

        /// <summary>
        /// Nombres de campo para cuadros de forma.
        /// </summary>
        public class FormField
        {
            /// <summary>
            ///  Id
            /// </summary>
            public const string Id = "ID";

            /// <summary>
            /// ProjectID
            /// </summary>
            public const string ProjectID = "Projecto ID";

            /// <summary>
            /// Fecha Descarga
            /// </summary>
            public const string FechaDescarga = "Fecha Descarga";

            /// <summary>
            /// Respuesta del mensaje
            /// </summary>
            public const string MsgRespuesta = "Mensaje Respuesta";

            /// <summary>
            /// Estatus
            /// </summary>
            public const string Estatus = "Estado";
        }
    }
}
