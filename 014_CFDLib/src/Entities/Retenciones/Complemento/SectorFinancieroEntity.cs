using System;
using System.CodeDom.Compiler;

namespace CFDLib.Entities.Retenciones.Complemento
{
	public class SectorFinancieroEntity : IComplementoEntity
	{
		private string version;

		private string idFideicom;

		private string nomFideicom;

		private string descripFideicom;

		public RetencionesEntity.TipoComplementos Tipo
		{
			get
			{
				return RetencionesEntity.TipoComplementos.SECTOR_FINANCIERO;
			}
		}

		public string Version
		{
			get
			{
				return this.version;
			}
			set
			{
				this.version = value;
			}
		}

		public string IdFideicom
		{
			get
			{
				return this.idFideicom;
			}
			set
			{
				this.idFideicom = value;
			}
		}

		public string NomFideicom
		{
			get
			{
				return this.nomFideicom;
			}
			set
			{
				this.nomFideicom = value;
			}
		}

		public string DescripFideicom
		{
			get
			{
				return this.descripFideicom;
			}
			set
			{
				this.descripFideicom = value;
			}
		}

		public SectorFinancieroEntity()
		{
			this.version = StringResources.Decode(1650522135);
		}

		[GeneratedCode("Entity Generator", "1.0.0.0")]
		public class FieldNames
		{
			[GeneratedCode("Entity Generator", "1.0.0.0")]
			public const string Version = "Version";

			[GeneratedCode("Entity Generator", "1.0.0.0")]
			public const string Clave = "NoRetencion";

			[GeneratedCode("Entity Generator", "1.0.0.0")]
			public const string IdFideicom = "IdFideicom";

			[GeneratedCode("Entity Generator", "1.0.0.0")]
			public const string NomFideicom = "NomFideicom";

			[GeneratedCode("Entity Generator", "1.0.0.0")]
			public const string DescripFideicom = "DescripFideicom";
		}
	}
}
