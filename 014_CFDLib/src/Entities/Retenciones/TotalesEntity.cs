using CFDLib.Entities.Retenciones.Complemento;
using System.Collections.Generic;
using System.CodeDom.Compiler;

namespace CFDLib.Entities.Retenciones
{
	public class TotalesEntity
	{
		private decimal montoTotOperacion;

		private decimal montoTotGrav;

		private decimal montoTotExent;

		private decimal montTotRet;

		private List<ImpRetenidos> impuestosRetenidos;

		public decimal MontoTotOperacion
		{
			get
			{
				return this.montoTotOperacion;
			}
			set
			{
				this.montoTotOperacion = value;
			}
		}

		public decimal MontoTotGrav
		{
			get
			{
				return this.montoTotGrav;
			}
			set
			{
				this.montoTotGrav = value;
			}
		}

		public decimal MontoTotExent
		{
			get
			{
				return this.montoTotExent;
			}
			set
			{
				this.montoTotExent = value;
			}
		}

		public decimal MontTotRet
		{
			get
			{
				return this.montTotRet;
			}
			set
			{
				this.montTotRet = value;
			}
		}

		public List<ImpRetenidos> ImpuestosRetenidos
		{
			get
			{
				return this.impuestosRetenidos;
			}
			set
			{
				this.impuestosRetenidos = value;
			}
		}

		[GeneratedCode("Entity Generator", "1.0.0.0")]
		public class FieldNames
		{
			[GeneratedCode("Entity Generator", "1.0.0.0")]
			public const string TotOperacion = "Montototal";

			[GeneratedCode("Entity Generator", "1.0.0.0")]
			public const string TotGravado = "Montogravado";

			[GeneratedCode("Entity Generator", "1.0.0.0")]
			public const string TotExento = "Montoexento";

			[GeneratedCode("Entity Generator", "1.0.0.0")]
			public const string TotRetenido = "Montototalreten";

			[GeneratedCode("Entity Generator", "1.0.0.0")]
			public const string Clave = "Num_doc";
		}
	}
}
