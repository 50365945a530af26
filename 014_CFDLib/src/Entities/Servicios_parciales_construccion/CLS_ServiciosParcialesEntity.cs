/*
 * Holds a version string, the NumPerLicoAut value and a CLS_Inmueble address as one record. No
 * constructor sets them, so all three start null until assigned.
 */
using System;
using System.CodeDom.Compiler;

namespace CFDLib.Entities.Servicios_parciales_construccion
{
	public class CLS_ServiciosParcialesEntity
	{
		private string version;

		private string numPerLicoAut;

		private CLS_Inmueble inmueble;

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

		public string NumPerLicoAut
		{
			get
			{
				return this.numPerLicoAut;
			}
			set
			{
				this.numPerLicoAut = value;
			}
		}

		public CLS_Inmueble Inmueble
		{
			get
			{
				return this.inmueble;
			}
			set
			{
				this.inmueble = value;
			}
		}
	}
}
