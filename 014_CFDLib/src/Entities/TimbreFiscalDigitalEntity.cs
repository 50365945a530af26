/*
 * Stores digital stamp data as a UUID, a stamping time and three strings, through plain getters
 * and setters.
 */
using System;
using System.CodeDom.Compiler;

namespace CFDLib.Entities
{
	public class TimbreFiscalDigitalEntity
	{
		private string uuid;

		/// <summary>
		/// This is a value type, so it cannot be null, and an unset stamp reads as
		/// DateTime.MinValue.
		/// </summary>
		private DateTime fechaTimbrado;

		private string selloCfd;

		private string noCertificadoSat;

		private string selloSat;

		public string UUID
		{
			get
			{
				return this.uuid;
			}
			set
			{
				this.uuid = value;
			}
		}

		public DateTime FechaTimbrado
		{
			get
			{
				return this.fechaTimbrado;
			}
			set
			{
				this.fechaTimbrado = value;
			}
		}

		public string selloCFD
		{
			get
			{
				return this.selloCfd;
			}
			set
			{
				this.selloCfd = value;
			}
		}

		public string noCertificadoSAT
		{
			get
			{
				return this.noCertificadoSat;
			}
			set
			{
				this.noCertificadoSat = value;
			}
		}

		public string selloSAT
		{
			get
			{
				return this.selloSat;
			}
			set
			{
				this.selloSat = value;
			}
		}

		/// <summary>
		/// Sets every string to empty so readers get "" rather than null before anything is
		/// assigned.
		/// </summary>
		public TimbreFiscalDigitalEntity()
		{
			this.uuid = string.Empty;
			this.selloCfd = string.Empty;
			this.noCertificadoSat = string.Empty;
			this.selloSat = string.Empty;
		}
	}
}
