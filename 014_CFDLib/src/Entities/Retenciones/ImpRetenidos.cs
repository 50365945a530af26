using CFDLib.Entities.Retenciones.Complemento;
using System.CodeDom.Compiler;

namespace CFDLib.Entities.Retenciones
{
	public class ImpRetenidos
	{
		private decimal baseRet;

		private string impuesto;

		private decimal montoRet;

		private string tipoPagoRet;

		public decimal BaseRet
		{
			get
			{
				return this.baseRet;
			}
			set
			{
				this.baseRet = value;
			}
		}

		public string Impuesto
		{
			get
			{
				return this.impuesto;
			}
			set
			{
				this.impuesto = value;
			}
		}

		public decimal MontoRet
		{
			get
			{
				return this.montoRet;
			}
			set
			{
				this.montoRet = value;
			}
		}

		public string TipoPagoRet
		{
			get
			{
				return this.tipoPagoRet;
			}
			set
			{
				this.tipoPagoRet = value;
			}
		}

		[GeneratedCode("Entity Generator", "1.0.0.0")]
		public class FieldNames
		{
			[GeneratedCode("Entity Generator", "1.0.0.0")]
			public const string Base = "BaseImp";

			[GeneratedCode("Entity Generator", "1.0.0.0")]
			public const string Impuesto = "Impuesto";

			[GeneratedCode("Entity Generator", "1.0.0.0")]
			public const string MontoRetenido = "montoRet";

			[GeneratedCode("Entity Generator", "1.0.0.0")]
			public const string TipoPago = "TipoPagoRet";

			[GeneratedCode("Entity Generator", "1.0.0.0")]
			public const string Clave = "idRet";
		}
	}
}
