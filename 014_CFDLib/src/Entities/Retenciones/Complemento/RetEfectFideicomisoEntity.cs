using System.CodeDom.Compiler;

namespace CFDLib.Entities.Retenciones.Complemento
{
	public class RetEfectFideicomisoEntity
	{
		private double montRetRelPagFideic;

		private string descRetRelPagFideic;

		public double MontRetRelPagFideic
		{
			get
			{
				return this.montRetRelPagFideic;
			}
			set
			{
				this.montRetRelPagFideic = value;
			}
		}

		public string DescRetRelPagFideic
		{
			get
			{
				return this.descRetRelPagFideic;
			}
			set
			{
				this.descRetRelPagFideic = value;
			}
		}

		[GeneratedCode("Entity Generator", "1.0.0.0")]
		public class FieldNames
		{
			[GeneratedCode("Entity Generator", "1.0.0.0")]
			public const string MontRetRelPagFideic = "MontRetRelPagFi";

			[GeneratedCode("Entity Generator", "1.0.0.0")]
			public const string DescRetRelPagFideic = "DescRetRelPagFi";
		}
	}
}
