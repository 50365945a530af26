using System.CodeDom.Compiler;

namespace CFDLib.Entities.Retenciones
{
	public class ReceptorEntity
	{
		private string nacionalidad;

		private string email;

		private RNacionalEntity nacional;

		private RExtranjeroEntity extranjero;

		public string Nacionalidad
		{
			get
			{
				return this.nacionalidad;
			}
			set
			{
				this.nacionalidad = value;
			}
		}

		public string eMail
		{
			get
			{
				return this.email;
			}
			set
			{
				this.email = value;
			}
		}

		public RNacionalEntity Nacional
		{
			get
			{
				return this.nacional;
			}
			set
			{
				this.nacional = value;
			}
		}

		public RExtranjeroEntity Extranjero
		{
			get
			{
				return this.extranjero;
			}
			set
			{
				this.extranjero = value;
			}
		}

		[GeneratedCode("Entity Generator", "1.0.0.0")]
		public class FieldNames
		{
			[GeneratedCode("Entity Generator", "1.0.0.0")]
			public const string Nacionalidad = "NacionalidadRec";

			[GeneratedCode("Entity Generator", "1.0.0.0")]
			public const string Clave = "Num_doc";

			[GeneratedCode("Entity Generator", "1.0.0.0")]
			public const string email = "email";
		}
	}
}
