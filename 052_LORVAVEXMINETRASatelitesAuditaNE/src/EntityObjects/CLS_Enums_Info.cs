namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects
{
    public class CLS_Enums_Info
    {
        /// <summary>
        /// Ninguno is explicitly 4, so value 3 is unused; the first three take 0, 1 and 2.
        /// </summary>
        public enum ApartmentState
        {
            MTA,
            STA,
            Unknown,
            Ninguno= 4
        }
        /// <summary>
        /// localización de los archivos convertidos en csv, al escoger la opción de copiar al mover los documentos
        /// </summary>
        public enum DirectoryMove
        {
            /// <summary>
            /// Explicit values 0 to 2 allow storing or comparing as integers.
            /// </summary>
            PorProcesar = 0,
            Correctos = 1,
            Errores = 2
        }
        /// <summary>
        /// Enumerados para los posibles errores al comprobar los documentos
        /// </summary>
        public enum Tipo_Errores
        {
            Error_Copiado,
            Error_Verificacion,
            Error_Creacion_CSV
        }

        public enum DateType
        {
            FechaFacturacion,
            FechaTimbrado
        }

        /// <summary>
        /// No is 0 and Si is 1, so casting a bool-like int maps directly.
        /// </summary>
        public enum DeleteDocument { No, Si }

        public enum Modulo
        {
            Guardata,
            AuditaNET
        }

        /// <summary>
        /// Tipos de documento para clientes o proveedores
        /// </summary>
        public enum Origin
        {
            Clientes,
            Proveedores
        }
        /// <summary>
        /// Tipos de reportes
        /// </summary>
        public enum TypeReport
        {
            Resumen,
            ConciliacionLayoutVsSAT,
            LayoutSinSAT,
            SATSinLayout,
            VentasGlobales
        }
        /// <summary>
        /// Tipo de correo
        /// </summary>
        public enum TypeEmail
        {
            Para,
            CC,
            CCO
        }
        /// <summary>
        /// Tipo de movimiento archivos
        /// </summary>
        public enum TypeMove
        {
            LocalToServer,
            ServerToLocal
        }
        /// <summary>
        /// Tipo de archivos a convertir
        /// </summary>
        public enum TypeFile
        {
            CSV_Proveedores_Resumen,
            CSV_Clientes_Resumen,
            CSV_Proveedores_Detallado,
            CSV_Clientes_Detallado,
            TXT_No_Emitidos_Proveedores,
            TXT_No_Emitidos_Clientes
        }

        /// <summary>
        /// Tipos de movimiento del sistema
        /// </summary>
        public enum TypeEvent
        {
            Nuevo,
            Modificar,
            Eliminar
        }

        public enum TypeMessage
        {
            Info,
            Error
        }

        public enum TypeCFDI
        {
            Ingreso,
            Egreso
        }

        public enum RequestType
        {
            CFDI,
            Metadatos
        }

        /// <summary>
        /// No is 0 and Si is 1, same as DeleteDocument.
        /// </summary>
        public enum SendEmail
        {
            No,
            Si
        }

        public enum DocumentSAT
        {
            Constancia_de_Situacion_Fiscal,

            Opinion_de_Cumplimiento_de_obligaciones_Fiscales
        }
    }
}
