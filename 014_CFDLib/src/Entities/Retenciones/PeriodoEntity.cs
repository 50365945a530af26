using CFDLib.Entities.Retenciones.Complemento;
using System.CodeDom.Compiler;

namespace CFDLib.Entities.Retenciones
{
	public class PeriodoEntity
	{
		private int mesIni;

		private int mesFin;

		private int ejerc;

		public int MesIni
		{
			get
			{
				return this.mesIni;
			}
			set
			{
				this.mesIni = value;
			}
		}

		public int MesFin
		{
			get
			{
				return this.mesFin;
			}
			set
			{
				this.mesFin = value;
			}
		}

		public int Ejerc
		{
			get
			{
				return this.ejerc;
			}
			set
			{
				this.ejerc = value;
			}
		}

		[GeneratedCode("Entity Generator", "1.0.0.0")]
		public class FieldNames
		{
			[GeneratedCode("Entity Generator", "1.0.0.0")]
			public const string MesInicio = "Mesinicial";

			[GeneratedCode("Entity Generator", "1.0.0.0")]
			public const string MesFin = "MesFinal";

			[GeneratedCode("Entity Generator", "1.0.0.0")]
			public const string Ejerc = "Ejercicio";

			[GeneratedCode("Entity Generator", "1.0.0.0")]
			public const string Clave = "Num_doc";
		}
	}
}
