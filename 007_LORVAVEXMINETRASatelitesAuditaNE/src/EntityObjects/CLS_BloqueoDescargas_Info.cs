/*
 * Plain data record holding an ID, a day, a Bloqueado flag, a message and a TotalDescargados
 * count; FieldNames holds the column name that matches each property.
 */
using System;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects
{
	public class CLS_BloqueoDescargas_Info
	{
		public class FieldNames
		{
			/// <summary>
			/// The ID property matches the NUM_DOC column, not a column named ID.
			/// </summary>
			public const string ID = "NUM_DOC";
			public const string Dia = "Dia";
			public const string Bloqueado = "Bloqueado";
			public const string Mensaje = "Mensaje";
			public const string TotalDescargados = "TotalDescargados";
		}

		public int ID { get; set; }
		public DateTime Dia { get; set; }
		public bool Bloqueado { get; set; }
		public string Mensaje { get; set; }
		public int TotalDescargados { get; set; }

		public CLS_BloqueoDescargas_Info() { }
	}
}
