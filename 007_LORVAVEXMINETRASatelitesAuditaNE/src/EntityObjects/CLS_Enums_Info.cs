/*
 * Groups the enumerations shared across the satellite as nested types of CLS_Enums_Info, a class
 * with only a public empty constructor, so they are referenced as CLS_Enums_Info.TypeFile,
 * CLS_Enums_Info.Modulo and so on.
 */
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects
{
    public class CLS_Enums_Info
    {
        /// <summary>
        /// TypeFile, DateType and Modulo pin their values explicitly, so their numbers stay fixed
        /// if members are reordered.
        /// </summary>
        public enum TypeFile
        {
            CSV_Proveedores_Resumen = 0,
            CSV_Clientes_Resumen = 1,
            CSV_Proveedores_Detallado = 2,
            CSV_Clientes_Detallado = 3,
            TXT_No_Emitidos_Proveedores = 4,
            TXT_No_Emitidos_Clientes = 5,
        }
        public enum DateType
        {
            FechaFacturacion = 0,
            FechaTimbrado = 1,
        }

        public enum Modulo
        {
            Guardata = 0,
            AuditaNET = 1,
        }

        /// <summary>
        /// Tipo_Errores, TypeEvent, DirectoryMove and TypeEmail have no explicit values, so members
        /// get 0, 1, 2 in declaration order; inserting or reordering members changes any value
        /// already stored or compared as a number.
        /// </summary>
        public enum Tipo_Errores
        {
            Error_Copiado,
            Error_Verificacion,
            Error_Creacion_CSV,
        }

        public enum TypeEvent
        {
            Nuevo,
            Modificar,
            Eliminar,
        }
        
        public enum SendEmail
        {
            No,    // 0
            Si,   // 1
        }

        public enum RequestType
        {
            CFDI,    // 0
            Metadatos,   // 1
        }
        public enum Origin
        {
            Clientes,    // 0
            Proveedores,   // 1
        }

        public enum DeleteDocument
        {
            No,    // 0
            Si,   // 1
        }

        public enum TypeCFDI
        {
            Ingreso,    // 0
            Egreso,   // 1
        }
        public enum TypeReport
        {
            Resumen,             //0
            ConciliacionLayoutVsSAT,   //1
            LayoutSinSAT,         //2
            SATSinLayout,         //3
            VentasGlobales,       //4
        }

        public enum DirectoryMove
        {
            PorProcesar,
            Correctos,
            Errores,
        }

        public enum TypeEmail
        {
            Para,
            CC,
            CCO
        }

        public enum DocumentSAT
        {
            Constancia_de_Situacion_Fiscal,    // 0
            Opinion_de_Cumplimiento_de_obligaciones_Fiscales,   // 1
        }

		/// <summary>
		/// Ninguno is set to 4, so 3 is not a member; casting 3 to this enum still compiles but
		/// matches no name.
		/// </summary>
		public enum ApartmentState
		{
			MTA,        // 0
			STA,        // 1
			Unknown,    // 2
			Ninguno = 4,
		}

        public CLS_Enums_Info() { }

		public enum TypeMove
		{
			LocalToServer,       //0
			ServerToLocal,       //1
		}
	}
}
