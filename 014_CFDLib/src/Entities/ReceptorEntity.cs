/*
 * Carries a recipient's RFC, name, email and address as plain settable properties, with no checks
 * on any value.
 */
namespace CFDLib.Entities
{
	public class ReceptorEntity
	{
		private UbicacionEntity mDomicilio;
		private string mRFC;
		private string mNombre;
		private string mEmail;
		public UbicacionEntity Domicilio
		{
			get
			{
				return this.mDomicilio;
			}
			set
			{
				this.mDomicilio = value;
			}
		}
		public string RFC
		{
			get
			{
				return this.mRFC;
			}
			set
			{
				this.mRFC = value;
			}
		}
		public string Nombre
		{
			get
			{
				return this.mNombre;
			}
			set
			{
				this.mNombre = value;
			}
		}
		public string Email
		{
			get
			{
				return this.mEmail;
			}
			set
			{
				this.mEmail = value;
			}
		}
		/// <summary>
		/// The strings start empty rather than null, but Domicilio stays null until a caller
		/// assigns an UbicacionEntity.
		/// </summary>
		public ReceptorEntity()
		{
			this.mRFC = string.Empty;
			this.mNombre = string.Empty;
			this.mEmail = string.Empty;
		}
	}
}
