using CFDLib.Entities.Retenciones.Complemento;
using System.CodeDom.Compiler;

namespace CFDLib.Entities.Retenciones
{
	public class EmisorEntity
	{
		private string rfcEmisor;

		private string nomDenRazSocE;

		private string curpE;

		public string RFCEmisor
		{
			get
			{
				return this.rfcEmisor;
			}
			set
			{
				this.rfcEmisor = value;
			}
		}

		public string NomDenRazSocE
		{
			get
			{
				return this.nomDenRazSocE;
			}
			set
			{
				this.nomDenRazSocE = value;
			}
		}

		public string CURPE
		{
			get
			{
				return this.curpE;
			}
			set
			{
				this.curpE = value;
			}
		}

		[GeneratedCode("Entity Generator", "1.0.0.0")]
		public class FieldNames
		{
			[GeneratedCode("Entity Generator", "1.0.0.0")]
			public const string CURP = "CURPE";
		}
	}
}
