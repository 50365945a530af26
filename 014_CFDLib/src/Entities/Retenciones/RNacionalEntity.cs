using CFDLib.Entities.Retenciones.Complemento;
using System.CodeDom.Compiler;

namespace CFDLib.Entities.Retenciones
{
	public class RNacionalEntity
	{
		private string rfcRecep;

		private string nomDenRazSocR;

		private string curpR;

		public string RFCRecep
		{
			get
			{
				return this.rfcRecep;
			}
			set
			{
				this.rfcRecep = value;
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

		public string CURPR
		{
			get
			{
				return this.curpR;
			}
			set
			{
				this.curpR = value;
			}
		}

		[GeneratedCode("Entity Generator", "1.0.0.0")]
		public class FieldNames
		{
			[GeneratedCode("Entity Generator", "1.0.0.0")]
			public const string RFC = "RFCReceptor";

			[GeneratedCode("Entity Generator", "1.0.0.0")]
			public const string RazonSocial = "RaznSocialRecep";

			[GeneratedCode("Entity Generator", "1.0.0.0")]
			public const string CURP = "CurpReceptor";
		}
	}
}
