/*
 * Holds the header data of a withholding document: version, series and folio, issuer seal and
 * certificate, issue and stamping dates, UUID and raw XML, and generation and cancellation flags.
 * Every property is a plain field-backed accessor except FechaFormatted, which is rebuilt from
 * FechaExp on each read. The nested FieldNames class supplies string keys for these values, and no
 * code here reads or writes through them.
 */
using CFDLib.Enumerations;
using System;
using System.Globalization;
namespace CFDLib.Entities.Retenciones
{
	public class BaseRetencionEntity
	{
		/// <summary>
		/// A constant's name does not always equal its value: Id holds "num_doc", Descripcion holds
		/// "Descr", FolioInt holds "Folio" and UUID holds lowercase "uuid". Refer to the constant
		/// rather than retyping a property name.
		/// </summary>
		public class FieldNames
		{
			public const string Version = "Version";
			public const string FolioInt = "Folio";
			public const string Sello = "Sello";
			public const string NumCert = "NumCert";
			public const string Cert = "Cert";
			public const string FechaExp = "FechaExp";
			public const string CveRet = "CveRet";
			public const string Descripcion = "Descr";
			public const string UUID = "uuid";
			public const string xml = "xml";
			public const string IsGenerated = "isGenerated";
			public const string IsCancelled = "isCancelled";
			public const string CancelledOn = "cancelledOn";
			public const string Serie = "serie";
			public const string FechaTimb = "FechaTimb";
			public const string Id = "num_doc";
			public const string SelloSAT = "SelloSAT";
			public const string CertificadoSAT = "CertSAT";
			public const string CveDescript = "CveDescript";
		}
		private string mVersion;
		private string mFolioInt;
		private string mSello;
		private string mNumCert;
		private string mCert;
		/// <summary>
		/// DateTime fields start at DateTime.MinValue and bools at false until set. An unset
		/// FechaExp or CancelledOn therefore looks the same as one explicitly set to the minimum
		/// date.
		/// </summary>
		private DateTime mFechaExp;
		private string mCveRetenc;
		private string mDescRetenc;
		private string mUUID;
		private string mXML;
		private bool mIsGenerated;
		private bool mIsCancelled;
		/// <summary>
		/// IsCancelledSAT is a separate field from IsCancelled. The two flags are set
		/// independently, and nothing here keeps them in step.
		/// </summary>
		private bool mIsCancelledSAT;
		private DateTime mCancelledOn;
		private string mSerie;
		/// <summary>
		/// FechaTimbrado is separate from FechaExp, so FechaFormatted reflects only the issue date.
		/// </summary>
		private DateTime mFechaTimbrado;
		private int mId;
		private int mBookId;
		private string mSelloSAT;
		private string mCertificadoSAT;
		private string mCveDescripción;
		public string Version
		{
			get
			{
				return this.mVersion;
			}
			set
			{
				this.mVersion = value;
			}
		}
		public string FolioInt
		{
			get
			{
				return this.mFolioInt;
			}
			set
			{
				this.mFolioInt = value;
			}
		}
		public string Sello
		{
			get
			{
				return this.mSello;
			}
			set
			{
				this.mSello = value;
			}
		}
		public string NumCert
		{
			get
			{
				return this.mNumCert;
			}
			set
			{
				this.mNumCert = value;
			}
		}
		public string Cert
		{
			get
			{
				return this.mCert;
			}
			set
			{
				this.mCert = value;
			}
		}
		public DateTime FechaExp
		{
			get
			{
				return this.mFechaExp;
			}
			set
			{
				this.mFechaExp = value;
			}
		}
		/// <summary>
		/// The invariant "s" pattern gives yyyy-MM-ddTHH:mm:ss, with no fraction or offset,
		/// whatever the current culture. The property has no setter, so it always follows FechaExp.
		/// </summary>
		public string FechaFormatted
		{
			get
			{
				return this.FechaExp.ToString("s", CultureInfo.InvariantCulture).Replace(' ', 'T').Replace('/', '-');
			}
		}
		public string CveRetenc
		{
			get
			{
				return this.mCveRetenc;
			}
			set
			{
				this.mCveRetenc = value;
			}
		}
		public string DescRetenc
		{
			get
			{
				return this.mDescRetenc;
			}
			set
			{
				this.mDescRetenc = value;
			}
		}
		public string UUID
		{
			get
			{
				return this.mUUID;
			}
			set
			{
				this.mUUID = value;
			}
		}
		public string XML
		{
			get
			{
				return this.mXML;
			}
			set
			{
				this.mXML = value;
			}
		}
		public bool IsGenerated
		{
			get
			{
				return this.mIsGenerated;
			}
			set
			{
				this.mIsGenerated = value;
			}
		}
		public bool IsCancelled
		{
			get
			{
				return this.mIsCancelled;
			}
			set
			{
				this.mIsCancelled = value;
			}
		}
		public bool IsCancelledSAT
		{
			get
			{
				return this.mIsCancelledSAT;
			}
			set
			{
				this.mIsCancelledSAT = value;
			}
		}
		public DateTime CancelledOn
		{
			get
			{
				return this.mCancelledOn;
			}
			set
			{
				this.mCancelledOn = value;
			}
		}
		public string Serie
		{
			get
			{
				return this.mSerie;
			}
			set
			{
				this.mSerie = value;
			}
		}
		public DateTime FechaTimbrado
		{
			get
			{
				return this.mFechaTimbrado;
			}
			set
			{
				this.mFechaTimbrado = value;
			}
		}
		public int Id
		{
			get
			{
				return this.mId;
			}
			set
			{
				this.mId = value;
			}
		}
		public int BookId
		{
			get
			{
				return this.mBookId;
			}
			set
			{
				this.mBookId = value;
			}
		}
		public string SelloSAT
		{
			get
			{
				return this.mSelloSAT;
			}
			set
			{
				this.mSelloSAT = value;
			}
		}
		public string CertificadoSAT
		{
			get
			{
				return this.mCertificadoSAT;
			}
			set
			{
				this.mCertificadoSAT = value;
			}
		}
		public string CveDescripción
		{
			get
			{
				return this.mCveDescripción;
			}
			set
			{
				this.mCveDescripción = value;
			}
		}
	}
}
