using CFDLib.Entities.Retenciones.Complemento;
using System.CodeDom.Compiler;

namespace CFDLib.Entities.Retenciones
{
	public class RExtranjeroEntity
	{
		private string numRegIdTrib;

		private string nomDenRazSocR;

		public string NumRegIdTrib
		{
			get
			{
				return this.numRegIdTrib;
			}
			set
			{
				this.numRegIdTrib = value;
			}
		}

		public string NomDenRazSocR
		{
			get
			{
				return this.nomDenRazSocR;
			}
			set
			{
				this.nomDenRazSocR = value;
			}
		}

		[GeneratedCode("Entity Generator", "1.0.0.0")]
		public class FieldNames
		{
			[GeneratedCode("Entity Generator", "1.0.0.0")]
			public const string NumReg = "Registrodeident";

			[GeneratedCode("Entity Generator", "1.0.0.0")]
			public const string RazonSocial = "RaznSocialRecep";
		}
	}
}
