using System;
using System.CodeDom.Compiler;
using System.Diagnostics;
using System.Threading;
using System.Web.Services;
using System.Web.Services.Protocols;
using System.Xml.Serialization;

namespace CFDLib.CFDIInvoiceOne
{
	[GeneratedCode("System.Web.Services", "4.8.3761.0")]
	[DebuggerStepThrough]
	[WebServiceBinding(Name = "TimbreCFDISoap", Namespace = "http://tempuri.org/")]
	public partial class TimbreCFDI : SoapHttpClientProtocol
	{
		private SoapHeaderAplicativoGratuito soapHeaderAplicativoGratuitoValueField;

		private SendOrPostCallback ObtenerCFDIOperationCompleted;

		private SendOrPostCallback ObtenerTFDOperationCompleted;

		private SendOrPostCallback ObtenerCFDIPruebaOperationCompleted;

		private SendOrPostCallback ObtenerTFDPruebaOperationCompleted;

		private SendOrPostCallback cancelaCFDIOperationCompleted;

		private SendOrPostCallback cancelaCFDI_PEMOperationCompleted;

		private SendOrPostCallback cancelaCFDIPruebasOperationCompleted;

		private SendOrPostCallback obtieneNumeroCertificadoPACOperationCompleted;

		private SendOrPostCallback obtieneFechaOperationCompleted;

		private SendOrPostCallback recuperaComprobanteXMLOperationCompleted;

		private SendOrPostCallback obtenerCFDIconReferenciaOperationCompleted;

		private SendOrPostCallback obtenerInfoIntegradorOperationCompleted;

		private SendOrPostCallback cancelaSATOperationCompleted;

		private SendOrPostCallback cancelaSATPruebasOperationCompleted;

		private bool useDefaultCredentialsSetExplicitly;

		private ObtenerCFDICompletedEventHandler obtenerCFDICompletedHandler;

		private ObtenerTFDCompletedEventHandler obtenerTFDCompletedHandler;

		private ObtenerCFDIPruebaCompletedEventHandler obtenerCFDIPruebaCompletedHandler;

		private ObtenerTFDPruebaCompletedEventHandler obtenerTFDPruebaCompletedHandler;

		private cancelaCFDICompletedEventHandler cancelaCFDICompletedHandler;

		private cancelaCFDI_PEMCompletedEventHandler cancelaCFDI_PEMCompletedHandler;

		private cancelaCFDIPruebasCompletedEventHandler cancelaCFDIPruebasCompletedHandler;

		private obtieneNumeroCertificadoPACCompletedEventHandler obtieneNumeroCertificadoPACCompletedHandler;

		private obtieneFechaCompletedEventHandler obtieneFechaCompletedHandler;

		private recuperaComprobanteXMLCompletedEventHandler recuperaComprobanteXMLCompletedHandler;

		private obtenerCFDIconReferenciaCompletedEventHandler obtenerCFDIconReferenciaCompletedHandler;

		private obtenerInfoIntegradorCompletedEventHandler obtenerInfoIntegradorCompletedHandler;

		private cancelaSATCompletedEventHandler cancelaSATCompletedHandler;

		private cancelaSATPruebasCompletedEventHandler cancelaSATPruebasCompletedHandler;

		public SoapHeaderAplicativoGratuito SoapHeaderAplicativoGratuitoValue
		{
			get
			{
				return soapHeaderAplicativoGratuitoValueField;
			}
			set
			{
				soapHeaderAplicativoGratuitoValueField = value;
			}
		}

		public new string Url
		{
			get
			{
				return base.Url;
			}
			set
			{
				if (IsLocalFileSystemWebService(base.Url) && !useDefaultCredentialsSetExplicitly && !IsLocalFileSystemWebService(value))
				{
					base.UseDefaultCredentials = false;
				}
				base.Url = value;
			}
		}

		public new bool UseDefaultCredentials
		{
			get
			{
				return base.UseDefaultCredentials;
			}
			set
			{
				base.UseDefaultCredentials = value;
				useDefaultCredentialsSetExplicitly = true;
			}
		}

		public event ObtenerCFDICompletedEventHandler ObtenerCFDICompleted
		{
			add
			{
				ObtenerCFDICompletedEventHandler obtenerCFDICompletedEventHandler = obtenerCFDICompletedHandler;
				ObtenerCFDICompletedEventHandler obtenerCFDICompletedEventHandler2;
				do
				{
					obtenerCFDICompletedEventHandler2 = obtenerCFDICompletedEventHandler;
					ObtenerCFDICompletedEventHandler value2 = (ObtenerCFDICompletedEventHandler)Delegate.Combine(obtenerCFDICompletedEventHandler2, value);
					obtenerCFDICompletedEventHandler = System.Threading.Interlocked.CompareExchange(ref obtenerCFDICompletedHandler, value2, obtenerCFDICompletedEventHandler2);
				}
				while (obtenerCFDICompletedEventHandler != obtenerCFDICompletedEventHandler2);
			}
			remove
			{
				ObtenerCFDICompletedEventHandler obtenerCFDICompletedEventHandler = obtenerCFDICompletedHandler;
				ObtenerCFDICompletedEventHandler obtenerCFDICompletedEventHandler2;
				do
				{
					obtenerCFDICompletedEventHandler2 = obtenerCFDICompletedEventHandler;
					ObtenerCFDICompletedEventHandler value2 = (ObtenerCFDICompletedEventHandler)Delegate.Remove(obtenerCFDICompletedEventHandler2, value);
					obtenerCFDICompletedEventHandler = System.Threading.Interlocked.CompareExchange(ref obtenerCFDICompletedHandler, value2, obtenerCFDICompletedEventHandler2);
				}
				while (obtenerCFDICompletedEventHandler != obtenerCFDICompletedEventHandler2);
			}
		}

		public event ObtenerTFDCompletedEventHandler ObtenerTFDCompleted
		{
			add
			{
				ObtenerTFDCompletedEventHandler obtenerTFDCompletedEventHandler = obtenerTFDCompletedHandler;
				ObtenerTFDCompletedEventHandler obtenerTFDCompletedEventHandler2;
				do
				{
					obtenerTFDCompletedEventHandler2 = obtenerTFDCompletedEventHandler;
					ObtenerTFDCompletedEventHandler value2 = (ObtenerTFDCompletedEventHandler)Delegate.Combine(obtenerTFDCompletedEventHandler2, value);
					obtenerTFDCompletedEventHandler = System.Threading.Interlocked.CompareExchange(ref obtenerTFDCompletedHandler, value2, obtenerTFDCompletedEventHandler2);
				}
				while (obtenerTFDCompletedEventHandler != obtenerTFDCompletedEventHandler2);
			}
			remove
			{
				ObtenerTFDCompletedEventHandler obtenerTFDCompletedEventHandler = obtenerTFDCompletedHandler;
				ObtenerTFDCompletedEventHandler obtenerTFDCompletedEventHandler2;
				do
				{
					obtenerTFDCompletedEventHandler2 = obtenerTFDCompletedEventHandler;
					ObtenerTFDCompletedEventHandler value2 = (ObtenerTFDCompletedEventHandler)Delegate.Remove(obtenerTFDCompletedEventHandler2, value);
					obtenerTFDCompletedEventHandler = System.Threading.Interlocked.CompareExchange(ref obtenerTFDCompletedHandler, value2, obtenerTFDCompletedEventHandler2);
				}
				while (obtenerTFDCompletedEventHandler != obtenerTFDCompletedEventHandler2);
			}
		}

		public event ObtenerCFDIPruebaCompletedEventHandler ObtenerCFDIPruebaCompleted
		{
			add
			{
				ObtenerCFDIPruebaCompletedEventHandler obtenerCFDIPruebaCompletedEventHandler = obtenerCFDIPruebaCompletedHandler;
				ObtenerCFDIPruebaCompletedEventHandler obtenerCFDIPruebaCompletedEventHandler2;
				do
				{
					obtenerCFDIPruebaCompletedEventHandler2 = obtenerCFDIPruebaCompletedEventHandler;
					ObtenerCFDIPruebaCompletedEventHandler value2 = (ObtenerCFDIPruebaCompletedEventHandler)Delegate.Combine(obtenerCFDIPruebaCompletedEventHandler2, value);
					obtenerCFDIPruebaCompletedEventHandler = System.Threading.Interlocked.CompareExchange(ref obtenerCFDIPruebaCompletedHandler, value2, obtenerCFDIPruebaCompletedEventHandler2);
				}
				while (obtenerCFDIPruebaCompletedEventHandler != obtenerCFDIPruebaCompletedEventHandler2);
			}
			remove
			{
				ObtenerCFDIPruebaCompletedEventHandler obtenerCFDIPruebaCompletedEventHandler = obtenerCFDIPruebaCompletedHandler;
				ObtenerCFDIPruebaCompletedEventHandler obtenerCFDIPruebaCompletedEventHandler2;
				do
				{
					obtenerCFDIPruebaCompletedEventHandler2 = obtenerCFDIPruebaCompletedEventHandler;
					ObtenerCFDIPruebaCompletedEventHandler value2 = (ObtenerCFDIPruebaCompletedEventHandler)Delegate.Remove(obtenerCFDIPruebaCompletedEventHandler2, value);
					obtenerCFDIPruebaCompletedEventHandler = System.Threading.Interlocked.CompareExchange(ref obtenerCFDIPruebaCompletedHandler, value2, obtenerCFDIPruebaCompletedEventHandler2);
				}
				while (obtenerCFDIPruebaCompletedEventHandler != obtenerCFDIPruebaCompletedEventHandler2);
			}
		}

		public event ObtenerTFDPruebaCompletedEventHandler ObtenerTFDPruebaCompleted
		{
			add
			{
				ObtenerTFDPruebaCompletedEventHandler obtenerTFDPruebaCompletedEventHandler = obtenerTFDPruebaCompletedHandler;
				ObtenerTFDPruebaCompletedEventHandler obtenerTFDPruebaCompletedEventHandler2;
				do
				{
					obtenerTFDPruebaCompletedEventHandler2 = obtenerTFDPruebaCompletedEventHandler;
					ObtenerTFDPruebaCompletedEventHandler value2 = (ObtenerTFDPruebaCompletedEventHandler)Delegate.Combine(obtenerTFDPruebaCompletedEventHandler2, value);
					obtenerTFDPruebaCompletedEventHandler = System.Threading.Interlocked.CompareExchange(ref obtenerTFDPruebaCompletedHandler, value2, obtenerTFDPruebaCompletedEventHandler2);
				}
				while (obtenerTFDPruebaCompletedEventHandler != obtenerTFDPruebaCompletedEventHandler2);
			}
			remove
			{
				ObtenerTFDPruebaCompletedEventHandler obtenerTFDPruebaCompletedEventHandler = obtenerTFDPruebaCompletedHandler;
				ObtenerTFDPruebaCompletedEventHandler obtenerTFDPruebaCompletedEventHandler2;
				do
				{
					obtenerTFDPruebaCompletedEventHandler2 = obtenerTFDPruebaCompletedEventHandler;
					ObtenerTFDPruebaCompletedEventHandler value2 = (ObtenerTFDPruebaCompletedEventHandler)Delegate.Remove(obtenerTFDPruebaCompletedEventHandler2, value);
					obtenerTFDPruebaCompletedEventHandler = System.Threading.Interlocked.CompareExchange(ref obtenerTFDPruebaCompletedHandler, value2, obtenerTFDPruebaCompletedEventHandler2);
				}
				while (obtenerTFDPruebaCompletedEventHandler != obtenerTFDPruebaCompletedEventHandler2);
			}
		}

		public event cancelaCFDICompletedEventHandler cancelaCFDICompleted
		{
			add
			{
				cancelaCFDICompletedEventHandler cancelaCFDICompletedEventHandler = cancelaCFDICompletedHandler;
				cancelaCFDICompletedEventHandler cancelaCFDICompletedEventHandler2;
				do
				{
					cancelaCFDICompletedEventHandler2 = cancelaCFDICompletedEventHandler;
					cancelaCFDICompletedEventHandler value2 = (cancelaCFDICompletedEventHandler)Delegate.Combine(cancelaCFDICompletedEventHandler2, value);
					cancelaCFDICompletedEventHandler = System.Threading.Interlocked.CompareExchange(ref cancelaCFDICompletedHandler, value2, cancelaCFDICompletedEventHandler2);
				}
				while (cancelaCFDICompletedEventHandler != cancelaCFDICompletedEventHandler2);
			}
			remove
			{
				cancelaCFDICompletedEventHandler cancelaCFDICompletedEventHandler = cancelaCFDICompletedHandler;
				cancelaCFDICompletedEventHandler cancelaCFDICompletedEventHandler2;
				do
				{
					cancelaCFDICompletedEventHandler2 = cancelaCFDICompletedEventHandler;
					cancelaCFDICompletedEventHandler value2 = (cancelaCFDICompletedEventHandler)Delegate.Remove(cancelaCFDICompletedEventHandler2, value);
					cancelaCFDICompletedEventHandler = System.Threading.Interlocked.CompareExchange(ref cancelaCFDICompletedHandler, value2, cancelaCFDICompletedEventHandler2);
				}
				while (cancelaCFDICompletedEventHandler != cancelaCFDICompletedEventHandler2);
			}
		}

		public event cancelaCFDI_PEMCompletedEventHandler cancelaCFDI_PEMCompleted
		{
			add
			{
				cancelaCFDI_PEMCompletedEventHandler cancelaCFDI_PEMCompletedEventHandler = cancelaCFDI_PEMCompletedHandler;
				cancelaCFDI_PEMCompletedEventHandler cancelaCFDI_PEMCompletedEventHandler2;
				do
				{
					cancelaCFDI_PEMCompletedEventHandler2 = cancelaCFDI_PEMCompletedEventHandler;
					cancelaCFDI_PEMCompletedEventHandler value2 = (cancelaCFDI_PEMCompletedEventHandler)Delegate.Combine(cancelaCFDI_PEMCompletedEventHandler2, value);
					cancelaCFDI_PEMCompletedEventHandler = System.Threading.Interlocked.CompareExchange(ref cancelaCFDI_PEMCompletedHandler, value2, cancelaCFDI_PEMCompletedEventHandler2);
				}
				while (cancelaCFDI_PEMCompletedEventHandler != cancelaCFDI_PEMCompletedEventHandler2);
			}
			remove
			{
				cancelaCFDI_PEMCompletedEventHandler cancelaCFDI_PEMCompletedEventHandler = cancelaCFDI_PEMCompletedHandler;
				cancelaCFDI_PEMCompletedEventHandler cancelaCFDI_PEMCompletedEventHandler2;
				do
				{
					cancelaCFDI_PEMCompletedEventHandler2 = cancelaCFDI_PEMCompletedEventHandler;
					cancelaCFDI_PEMCompletedEventHandler value2 = (cancelaCFDI_PEMCompletedEventHandler)Delegate.Remove(cancelaCFDI_PEMCompletedEventHandler2, value);
					cancelaCFDI_PEMCompletedEventHandler = System.Threading.Interlocked.CompareExchange(ref cancelaCFDI_PEMCompletedHandler, value2, cancelaCFDI_PEMCompletedEventHandler2);
				}
				while (cancelaCFDI_PEMCompletedEventHandler != cancelaCFDI_PEMCompletedEventHandler2);
			}
		}

		public event cancelaCFDIPruebasCompletedEventHandler cancelaCFDIPruebasCompleted
		{
			add
			{
				cancelaCFDIPruebasCompletedEventHandler cancelaCFDIPruebasCompletedEventHandler = cancelaCFDIPruebasCompletedHandler;
				cancelaCFDIPruebasCompletedEventHandler cancelaCFDIPruebasCompletedEventHandler2;
				do
				{
					cancelaCFDIPruebasCompletedEventHandler2 = cancelaCFDIPruebasCompletedEventHandler;
					cancelaCFDIPruebasCompletedEventHandler value2 = (cancelaCFDIPruebasCompletedEventHandler)Delegate.Combine(cancelaCFDIPruebasCompletedEventHandler2, value);
					cancelaCFDIPruebasCompletedEventHandler = System.Threading.Interlocked.CompareExchange(ref cancelaCFDIPruebasCompletedHandler, value2, cancelaCFDIPruebasCompletedEventHandler2);
				}
				while (cancelaCFDIPruebasCompletedEventHandler != cancelaCFDIPruebasCompletedEventHandler2);
			}
			remove
			{
				cancelaCFDIPruebasCompletedEventHandler cancelaCFDIPruebasCompletedEventHandler = cancelaCFDIPruebasCompletedHandler;
				cancelaCFDIPruebasCompletedEventHandler cancelaCFDIPruebasCompletedEventHandler2;
				do
				{
					cancelaCFDIPruebasCompletedEventHandler2 = cancelaCFDIPruebasCompletedEventHandler;
					cancelaCFDIPruebasCompletedEventHandler value2 = (cancelaCFDIPruebasCompletedEventHandler)Delegate.Remove(cancelaCFDIPruebasCompletedEventHandler2, value);
					cancelaCFDIPruebasCompletedEventHandler = System.Threading.Interlocked.CompareExchange(ref cancelaCFDIPruebasCompletedHandler, value2, cancelaCFDIPruebasCompletedEventHandler2);
				}
				while (cancelaCFDIPruebasCompletedEventHandler != cancelaCFDIPruebasCompletedEventHandler2);
			}
		}

		public event obtieneNumeroCertificadoPACCompletedEventHandler obtieneNumeroCertificadoPACCompleted
		{
			add
			{
				obtieneNumeroCertificadoPACCompletedEventHandler obtieneNumeroCertificadoPACCompletedEventHandler = obtieneNumeroCertificadoPACCompletedHandler;
				obtieneNumeroCertificadoPACCompletedEventHandler obtieneNumeroCertificadoPACCompletedEventHandler2;
				do
				{
					obtieneNumeroCertificadoPACCompletedEventHandler2 = obtieneNumeroCertificadoPACCompletedEventHandler;
					obtieneNumeroCertificadoPACCompletedEventHandler value2 = (obtieneNumeroCertificadoPACCompletedEventHandler)Delegate.Combine(obtieneNumeroCertificadoPACCompletedEventHandler2, value);
					obtieneNumeroCertificadoPACCompletedEventHandler = System.Threading.Interlocked.CompareExchange(ref obtieneNumeroCertificadoPACCompletedHandler, value2, obtieneNumeroCertificadoPACCompletedEventHandler2);
				}
				while (obtieneNumeroCertificadoPACCompletedEventHandler != obtieneNumeroCertificadoPACCompletedEventHandler2);
			}
			remove
			{
				obtieneNumeroCertificadoPACCompletedEventHandler obtieneNumeroCertificadoPACCompletedEventHandler = obtieneNumeroCertificadoPACCompletedHandler;
				obtieneNumeroCertificadoPACCompletedEventHandler obtieneNumeroCertificadoPACCompletedEventHandler2;
				do
				{
					obtieneNumeroCertificadoPACCompletedEventHandler2 = obtieneNumeroCertificadoPACCompletedEventHandler;
					obtieneNumeroCertificadoPACCompletedEventHandler value2 = (obtieneNumeroCertificadoPACCompletedEventHandler)Delegate.Remove(obtieneNumeroCertificadoPACCompletedEventHandler2, value);
					obtieneNumeroCertificadoPACCompletedEventHandler = System.Threading.Interlocked.CompareExchange(ref obtieneNumeroCertificadoPACCompletedHandler, value2, obtieneNumeroCertificadoPACCompletedEventHandler2);
				}
				while (obtieneNumeroCertificadoPACCompletedEventHandler != obtieneNumeroCertificadoPACCompletedEventHandler2);
			}
		}

		public event obtieneFechaCompletedEventHandler obtieneFechaCompleted
		{
			add
			{
				obtieneFechaCompletedEventHandler obtieneFechaCompletedEventHandler = obtieneFechaCompletedHandler;
				obtieneFechaCompletedEventHandler obtieneFechaCompletedEventHandler2;
				do
				{
					obtieneFechaCompletedEventHandler2 = obtieneFechaCompletedEventHandler;
					obtieneFechaCompletedEventHandler value2 = (obtieneFechaCompletedEventHandler)Delegate.Combine(obtieneFechaCompletedEventHandler2, value);
					obtieneFechaCompletedEventHandler = System.Threading.Interlocked.CompareExchange(ref obtieneFechaCompletedHandler, value2, obtieneFechaCompletedEventHandler2);
				}
				while (obtieneFechaCompletedEventHandler != obtieneFechaCompletedEventHandler2);
			}
			remove
			{
				obtieneFechaCompletedEventHandler obtieneFechaCompletedEventHandler = obtieneFechaCompletedHandler;
				obtieneFechaCompletedEventHandler obtieneFechaCompletedEventHandler2;
				do
				{
					obtieneFechaCompletedEventHandler2 = obtieneFechaCompletedEventHandler;
					obtieneFechaCompletedEventHandler value2 = (obtieneFechaCompletedEventHandler)Delegate.Remove(obtieneFechaCompletedEventHandler2, value);
					obtieneFechaCompletedEventHandler = System.Threading.Interlocked.CompareExchange(ref obtieneFechaCompletedHandler, value2, obtieneFechaCompletedEventHandler2);
				}
				while (obtieneFechaCompletedEventHandler != obtieneFechaCompletedEventHandler2);
			}
		}

		public event recuperaComprobanteXMLCompletedEventHandler recuperaComprobanteXMLCompleted
		{
			add
			{
				recuperaComprobanteXMLCompletedEventHandler recuperaComprobanteXMLCompletedEventHandler = recuperaComprobanteXMLCompletedHandler;
				recuperaComprobanteXMLCompletedEventHandler recuperaComprobanteXMLCompletedEventHandler2;
				do
				{
					recuperaComprobanteXMLCompletedEventHandler2 = recuperaComprobanteXMLCompletedEventHandler;
					recuperaComprobanteXMLCompletedEventHandler value2 = (recuperaComprobanteXMLCompletedEventHandler)Delegate.Combine(recuperaComprobanteXMLCompletedEventHandler2, value);
					recuperaComprobanteXMLCompletedEventHandler = System.Threading.Interlocked.CompareExchange(ref recuperaComprobanteXMLCompletedHandler, value2, recuperaComprobanteXMLCompletedEventHandler2);
				}
				while (recuperaComprobanteXMLCompletedEventHandler != recuperaComprobanteXMLCompletedEventHandler2);
			}
			remove
			{
				recuperaComprobanteXMLCompletedEventHandler recuperaComprobanteXMLCompletedEventHandler = recuperaComprobanteXMLCompletedHandler;
				recuperaComprobanteXMLCompletedEventHandler recuperaComprobanteXMLCompletedEventHandler2;
				do
				{
					recuperaComprobanteXMLCompletedEventHandler2 = recuperaComprobanteXMLCompletedEventHandler;
					recuperaComprobanteXMLCompletedEventHandler value2 = (recuperaComprobanteXMLCompletedEventHandler)Delegate.Remove(recuperaComprobanteXMLCompletedEventHandler2, value);
					recuperaComprobanteXMLCompletedEventHandler = System.Threading.Interlocked.CompareExchange(ref recuperaComprobanteXMLCompletedHandler, value2, recuperaComprobanteXMLCompletedEventHandler2);
				}
				while (recuperaComprobanteXMLCompletedEventHandler != recuperaComprobanteXMLCompletedEventHandler2);
			}
		}

		public event obtenerCFDIconReferenciaCompletedEventHandler obtenerCFDIconReferenciaCompleted
		{
			add
			{
				obtenerCFDIconReferenciaCompletedEventHandler obtenerCFDIconReferenciaCompletedEventHandler = obtenerCFDIconReferenciaCompletedHandler;
				obtenerCFDIconReferenciaCompletedEventHandler obtenerCFDIconReferenciaCompletedEventHandler2;
				do
				{
					obtenerCFDIconReferenciaCompletedEventHandler2 = obtenerCFDIconReferenciaCompletedEventHandler;
					obtenerCFDIconReferenciaCompletedEventHandler value2 = (obtenerCFDIconReferenciaCompletedEventHandler)Delegate.Combine(obtenerCFDIconReferenciaCompletedEventHandler2, value);
					obtenerCFDIconReferenciaCompletedEventHandler = System.Threading.Interlocked.CompareExchange(ref obtenerCFDIconReferenciaCompletedHandler, value2, obtenerCFDIconReferenciaCompletedEventHandler2);
				}
				while (obtenerCFDIconReferenciaCompletedEventHandler != obtenerCFDIconReferenciaCompletedEventHandler2);
			}
			remove
			{
				obtenerCFDIconReferenciaCompletedEventHandler obtenerCFDIconReferenciaCompletedEventHandler = obtenerCFDIconReferenciaCompletedHandler;
				obtenerCFDIconReferenciaCompletedEventHandler obtenerCFDIconReferenciaCompletedEventHandler2;
				do
				{
					obtenerCFDIconReferenciaCompletedEventHandler2 = obtenerCFDIconReferenciaCompletedEventHandler;
					obtenerCFDIconReferenciaCompletedEventHandler value2 = (obtenerCFDIconReferenciaCompletedEventHandler)Delegate.Remove(obtenerCFDIconReferenciaCompletedEventHandler2, value);
					obtenerCFDIconReferenciaCompletedEventHandler = System.Threading.Interlocked.CompareExchange(ref obtenerCFDIconReferenciaCompletedHandler, value2, obtenerCFDIconReferenciaCompletedEventHandler2);
				}
				while (obtenerCFDIconReferenciaCompletedEventHandler != obtenerCFDIconReferenciaCompletedEventHandler2);
			}
		}

		public event obtenerInfoIntegradorCompletedEventHandler obtenerInfoIntegradorCompleted
		{
			add
			{
				obtenerInfoIntegradorCompletedEventHandler obtenerInfoIntegradorCompletedEventHandler = obtenerInfoIntegradorCompletedHandler;
				obtenerInfoIntegradorCompletedEventHandler obtenerInfoIntegradorCompletedEventHandler2;
				do
				{
					obtenerInfoIntegradorCompletedEventHandler2 = obtenerInfoIntegradorCompletedEventHandler;
					obtenerInfoIntegradorCompletedEventHandler value2 = (obtenerInfoIntegradorCompletedEventHandler)Delegate.Combine(obtenerInfoIntegradorCompletedEventHandler2, value);
					obtenerInfoIntegradorCompletedEventHandler = System.Threading.Interlocked.CompareExchange(ref obtenerInfoIntegradorCompletedHandler, value2, obtenerInfoIntegradorCompletedEventHandler2);
				}
				while (obtenerInfoIntegradorCompletedEventHandler != obtenerInfoIntegradorCompletedEventHandler2);
			}
			remove
			{
				obtenerInfoIntegradorCompletedEventHandler obtenerInfoIntegradorCompletedEventHandler = obtenerInfoIntegradorCompletedHandler;
				obtenerInfoIntegradorCompletedEventHandler obtenerInfoIntegradorCompletedEventHandler2;
				do
				{
					obtenerInfoIntegradorCompletedEventHandler2 = obtenerInfoIntegradorCompletedEventHandler;
					obtenerInfoIntegradorCompletedEventHandler value2 = (obtenerInfoIntegradorCompletedEventHandler)Delegate.Remove(obtenerInfoIntegradorCompletedEventHandler2, value);
					obtenerInfoIntegradorCompletedEventHandler = System.Threading.Interlocked.CompareExchange(ref obtenerInfoIntegradorCompletedHandler, value2, obtenerInfoIntegradorCompletedEventHandler2);
				}
				while (obtenerInfoIntegradorCompletedEventHandler != obtenerInfoIntegradorCompletedEventHandler2);
			}
		}

		public event cancelaSATCompletedEventHandler cancelaSATCompleted
		{
			add
			{
				cancelaSATCompletedEventHandler cancelaSATCompletedEventHandler = cancelaSATCompletedHandler;
				cancelaSATCompletedEventHandler cancelaSATCompletedEventHandler2;
				do
				{
					cancelaSATCompletedEventHandler2 = cancelaSATCompletedEventHandler;
					cancelaSATCompletedEventHandler value2 = (cancelaSATCompletedEventHandler)Delegate.Combine(cancelaSATCompletedEventHandler2, value);
					cancelaSATCompletedEventHandler = System.Threading.Interlocked.CompareExchange(ref cancelaSATCompletedHandler, value2, cancelaSATCompletedEventHandler2);
				}
				while (cancelaSATCompletedEventHandler != cancelaSATCompletedEventHandler2);
			}
			remove
			{
				cancelaSATCompletedEventHandler cancelaSATCompletedEventHandler = cancelaSATCompletedHandler;
				cancelaSATCompletedEventHandler cancelaSATCompletedEventHandler2;
				do
				{
					cancelaSATCompletedEventHandler2 = cancelaSATCompletedEventHandler;
					cancelaSATCompletedEventHandler value2 = (cancelaSATCompletedEventHandler)Delegate.Remove(cancelaSATCompletedEventHandler2, value);
					cancelaSATCompletedEventHandler = System.Threading.Interlocked.CompareExchange(ref cancelaSATCompletedHandler, value2, cancelaSATCompletedEventHandler2);
				}
				while (cancelaSATCompletedEventHandler != cancelaSATCompletedEventHandler2);
			}
		}

		public event cancelaSATPruebasCompletedEventHandler cancelaSATPruebasCompleted
		{
			add
			{
				cancelaSATPruebasCompletedEventHandler cancelaSATPruebasCompletedEventHandler = cancelaSATPruebasCompletedHandler;
				cancelaSATPruebasCompletedEventHandler cancelaSATPruebasCompletedEventHandler2;
				do
				{
					cancelaSATPruebasCompletedEventHandler2 = cancelaSATPruebasCompletedEventHandler;
					cancelaSATPruebasCompletedEventHandler value2 = (cancelaSATPruebasCompletedEventHandler)Delegate.Combine(cancelaSATPruebasCompletedEventHandler2, value);
					cancelaSATPruebasCompletedEventHandler = System.Threading.Interlocked.CompareExchange(ref cancelaSATPruebasCompletedHandler, value2, cancelaSATPruebasCompletedEventHandler2);
				}
				while (cancelaSATPruebasCompletedEventHandler != cancelaSATPruebasCompletedEventHandler2);
			}
			remove
			{
				cancelaSATPruebasCompletedEventHandler cancelaSATPruebasCompletedEventHandler = cancelaSATPruebasCompletedHandler;
				cancelaSATPruebasCompletedEventHandler cancelaSATPruebasCompletedEventHandler2;
				do
				{
					cancelaSATPruebasCompletedEventHandler2 = cancelaSATPruebasCompletedEventHandler;
					cancelaSATPruebasCompletedEventHandler value2 = (cancelaSATPruebasCompletedEventHandler)Delegate.Remove(cancelaSATPruebasCompletedEventHandler2, value);
					cancelaSATPruebasCompletedEventHandler = System.Threading.Interlocked.CompareExchange(ref cancelaSATPruebasCompletedHandler, value2, cancelaSATPruebasCompletedEventHandler2);
				}
				while (cancelaSATPruebasCompletedEventHandler != cancelaSATPruebasCompletedEventHandler2);
			}
		}

		public TimbreCFDI()
		{
			Url = global::CFDLib.Properties.Settings.a().CFDLib_CFDIInvoiceOne_TimbreCFDI;
			if (IsLocalFileSystemWebService(Url))
			{
				UseDefaultCredentials = true;
				useDefaultCredentialsSetExplicitly = false;
			}
			else
			{
				useDefaultCredentialsSetExplicitly = true;
			}
		}

		[SoapDocumentMethod("http://tempuri.org/ObtenerCFDI", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
		[SoapHeader("SoapHeaderAplicativoGratuitoValue")]
		public IOAcuseTimbradoCfdi ObtenerCFDI(string nombreUsuario, string contrasena, string xmlComprobante)
		{
			return (IOAcuseTimbradoCfdi)Invoke(global::h.a(1650505110), new object[3]
			{
				nombreUsuario,
				contrasena,
				xmlComprobante
			})[0];
		}

		public void ObtenerCFDIAsync(string nombreUsuario, string contrasena, string xmlComprobante)
		{
			ObtenerCFDIAsync(nombreUsuario, contrasena, xmlComprobante, null);
		}

		public void ObtenerCFDIAsync(string nombreUsuario, string contrasena, string xmlComprobante, object userState)
		{
			if (ObtenerCFDIOperationCompleted == null)
			{
				ObtenerCFDIOperationCompleted = OnObtenerCFDIOperationCompleted;
			}
			InvokeAsync(global::h.a(1650505110), new object[3]
			{
				nombreUsuario,
				contrasena,
				xmlComprobante
			}, ObtenerCFDIOperationCompleted, userState);
		}

		private void OnObtenerCFDIOperationCompleted(object arg)
		{
			if (obtenerCFDICompletedHandler != null)
			{
				InvokeCompletedEventArgs invokeCompletedEventArgs = (InvokeCompletedEventArgs)arg;
				obtenerCFDICompletedHandler(this, new ObtenerCFDICompletedEventArgs(invokeCompletedEventArgs.Results, invokeCompletedEventArgs.Error, invokeCompletedEventArgs.Cancelled, invokeCompletedEventArgs.UserState));
			}
		}

		[SoapHeader("SoapHeaderAplicativoGratuitoValue")]
		[SoapDocumentMethod("http://tempuri.org/ObtenerTFD", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
		public IOAcuseTimbradoCfdi ObtenerTFD(string nombreUsuario, string contrasena, string xmlComprobante)
		{
			return (IOAcuseTimbradoCfdi)Invoke(global::h.a(1650505208), new object[3]
			{
				nombreUsuario,
				contrasena,
				xmlComprobante
			})[0];
		}

		public void ObtenerTFDAsync(string nombreUsuario, string contrasena, string xmlComprobante)
		{
			ObtenerTFDAsync(nombreUsuario, contrasena, xmlComprobante, null);
		}

		public void ObtenerTFDAsync(string nombreUsuario, string contrasena, string xmlComprobante, object userState)
		{
			if (ObtenerTFDOperationCompleted == null)
			{
				ObtenerTFDOperationCompleted = OnObtenerTFDOperationCompleted;
			}
			InvokeAsync(global::h.a(1650505208), new object[3]
			{
				nombreUsuario,
				contrasena,
				xmlComprobante
			}, ObtenerTFDOperationCompleted, userState);
		}

		private void OnObtenerTFDOperationCompleted(object arg)
		{
			if (obtenerTFDCompletedHandler != null)
			{
				InvokeCompletedEventArgs invokeCompletedEventArgs = (InvokeCompletedEventArgs)arg;
				obtenerTFDCompletedHandler(this, new ObtenerTFDCompletedEventArgs(invokeCompletedEventArgs.Results, invokeCompletedEventArgs.Error, invokeCompletedEventArgs.Cancelled, invokeCompletedEventArgs.UserState));
			}
		}

		[SoapDocumentMethod("http://tempuri.org/ObtenerCFDIPrueba", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
		[SoapHeader("SoapHeaderAplicativoGratuitoValue")]
		public IOAcuseTimbradoCfdi ObtenerCFDIPrueba(string usuario, string contrasena, string xmlComprobante)
		{
			return (IOAcuseTimbradoCfdi)Invoke(global::h.a(1650505193), new object[3]
			{
				usuario,
				contrasena,
				xmlComprobante
			})[0];
		}

		public void ObtenerCFDIPruebaAsync(string usuario, string contrasena, string xmlComprobante)
		{
			ObtenerCFDIPruebaAsync(usuario, contrasena, xmlComprobante, null);
		}

		public void ObtenerCFDIPruebaAsync(string usuario, string contrasena, string xmlComprobante, object userState)
		{
			if (ObtenerCFDIPruebaOperationCompleted == null)
			{
				ObtenerCFDIPruebaOperationCompleted = OnObtenerCFDIPruebaOperationCompleted;
			}
			InvokeAsync(global::h.a(1650505193), new object[3]
			{
				usuario,
				contrasena,
				xmlComprobante
			}, ObtenerCFDIPruebaOperationCompleted, userState);
		}

		private void OnObtenerCFDIPruebaOperationCompleted(object arg)
		{
			if (obtenerCFDIPruebaCompletedHandler != null)
			{
				InvokeCompletedEventArgs invokeCompletedEventArgs = (InvokeCompletedEventArgs)arg;
				obtenerCFDIPruebaCompletedHandler(this, new ObtenerCFDIPruebaCompletedEventArgs(invokeCompletedEventArgs.Results, invokeCompletedEventArgs.Error, invokeCompletedEventArgs.Cancelled, invokeCompletedEventArgs.UserState));
			}
		}

		[SoapHeader("SoapHeaderAplicativoGratuitoValue")]
		[SoapDocumentMethod("http://tempuri.org/ObtenerTFDPrueba", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
		public IOAcuseTimbradoCfdi ObtenerTFDPrueba(string usuario, string contrasena, string xmlComprobante)
		{
			return (IOAcuseTimbradoCfdi)Invoke(global::h.a(1650505169), new object[3]
			{
				usuario,
				contrasena,
				xmlComprobante
			})[0];
		}

		public void ObtenerTFDPruebaAsync(string usuario, string contrasena, string xmlComprobante)
		{
			ObtenerTFDPruebaAsync(usuario, contrasena, xmlComprobante, null);
		}

		public void ObtenerTFDPruebaAsync(string usuario, string contrasena, string xmlComprobante, object userState)
		{
			if (ObtenerTFDPruebaOperationCompleted == null)
			{
				ObtenerTFDPruebaOperationCompleted = OnObtenerTFDPruebaOperationCompleted;
			}
			InvokeAsync(global::h.a(1650505169), new object[3]
			{
				usuario,
				contrasena,
				xmlComprobante
			}, ObtenerTFDPruebaOperationCompleted, userState);
		}

		private void OnObtenerTFDPruebaOperationCompleted(object arg)
		{
			if (obtenerTFDPruebaCompletedHandler != null)
			{
				InvokeCompletedEventArgs invokeCompletedEventArgs = (InvokeCompletedEventArgs)arg;
				obtenerTFDPruebaCompletedHandler(this, new ObtenerTFDPruebaCompletedEventArgs(invokeCompletedEventArgs.Results, invokeCompletedEventArgs.Error, invokeCompletedEventArgs.Cancelled, invokeCompletedEventArgs.UserState));
			}
		}

		[SoapHeader("SoapHeaderAplicativoGratuitoValue")]
		[SoapDocumentMethod("http://tempuri.org/cancelaCFDI", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
		public IOAcuseCancelacion cancelaCFDI(string nombreUsuario, string contrasena, string rfcEmisor, Guid[] listaUuid, string pfxBase64, string contrasenaPfx)
		{
			return (IOAcuseCancelacion)Invoke(global::h.a(1650505016), new object[6]
			{
				nombreUsuario,
				contrasena,
				rfcEmisor,
				listaUuid,
				pfxBase64,
				contrasenaPfx
			})[0];
		}

		public void cancelaCFDIAsync(string nombreUsuario, string contrasena, string rfcEmisor, Guid[] listaUuid, string pfxBase64, string contrasenaPfx)
		{
			cancelaCFDIAsync(nombreUsuario, contrasena, rfcEmisor, listaUuid, pfxBase64, contrasenaPfx, null);
		}

		public void cancelaCFDIAsync(string nombreUsuario, string contrasena, string rfcEmisor, Guid[] listaUuid, string pfxBase64, string contrasenaPfx, object userState)
		{
			if (cancelaCFDIOperationCompleted == null)
			{
				cancelaCFDIOperationCompleted = OncancelaCFDIOperationCompleted;
			}
			InvokeAsync(global::h.a(1650505016), new object[6]
			{
				nombreUsuario,
				contrasena,
				rfcEmisor,
				listaUuid,
				pfxBase64,
				contrasenaPfx
			}, cancelaCFDIOperationCompleted, userState);
		}

		private void OncancelaCFDIOperationCompleted(object arg)
		{
			if (cancelaCFDICompletedHandler != null)
			{
				InvokeCompletedEventArgs invokeCompletedEventArgs = (InvokeCompletedEventArgs)arg;
				cancelaCFDICompletedHandler(this, new cancelaCFDICompletedEventArgs(invokeCompletedEventArgs.Results, invokeCompletedEventArgs.Error, invokeCompletedEventArgs.Cancelled, invokeCompletedEventArgs.UserState));
			}
		}

		[SoapDocumentMethod("http://tempuri.org/cancelaCFDI_PEM", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
		public IOAcuseCancelacion cancelaCFDI_PEM(string nombreUsuario, string contrasena, string rfcEmisor, Guid[] listaUuid, string cerBase64, string keyPemBase64)
		{
			return (IOAcuseCancelacion)Invoke(global::h.a(1650505002), new object[6]
			{
				nombreUsuario,
				contrasena,
				rfcEmisor,
				listaUuid,
				cerBase64,
				keyPemBase64
			})[0];
		}

		public void cancelaCFDI_PEMAsync(string nombreUsuario, string contrasena, string rfcEmisor, Guid[] listaUuid, string cerBase64, string keyPemBase64)
		{
			cancelaCFDI_PEMAsync(nombreUsuario, contrasena, rfcEmisor, listaUuid, cerBase64, keyPemBase64, null);
		}

		public void cancelaCFDI_PEMAsync(string nombreUsuario, string contrasena, string rfcEmisor, Guid[] listaUuid, string cerBase64, string keyPemBase64, object userState)
		{
			if (cancelaCFDI_PEMOperationCompleted == null)
			{
				cancelaCFDI_PEMOperationCompleted = OncancelaCFDI_PEMOperationCompleted;
			}
			InvokeAsync(global::h.a(1650505002), new object[6]
			{
				nombreUsuario,
				contrasena,
				rfcEmisor,
				listaUuid,
				cerBase64,
				keyPemBase64
			}, cancelaCFDI_PEMOperationCompleted, userState);
		}

		private void OncancelaCFDI_PEMOperationCompleted(object arg)
		{
			if (cancelaCFDI_PEMCompletedHandler != null)
			{
				InvokeCompletedEventArgs invokeCompletedEventArgs = (InvokeCompletedEventArgs)arg;
				cancelaCFDI_PEMCompletedHandler(this, new cancelaCFDI_PEMCompletedEventArgs(invokeCompletedEventArgs.Results, invokeCompletedEventArgs.Error, invokeCompletedEventArgs.Cancelled, invokeCompletedEventArgs.UserState));
			}
		}

		[SoapDocumentMethod("http://tempuri.org/cancelaCFDIPruebas", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
		[SoapHeader("SoapHeaderAplicativoGratuitoValue")]
		public IOAcuseCancelacion cancelaCFDIPruebas(string nombreUsuario, string contrasena, string rfcEmisor, Guid[] listaUuid, string pfxBase64, string contrasenaPfx)
		{
			return (IOAcuseCancelacion)Invoke(global::h.a(1650504976), new object[6]
			{
				nombreUsuario,
				contrasena,
				rfcEmisor,
				listaUuid,
				pfxBase64,
				contrasenaPfx
			})[0];
		}

		public void cancelaCFDIPruebasAsync(string nombreUsuario, string contrasena, string rfcEmisor, Guid[] listaUuid, string pfxBase64, string contrasenaPfx)
		{
			cancelaCFDIPruebasAsync(nombreUsuario, contrasena, rfcEmisor, listaUuid, pfxBase64, contrasenaPfx, null);
		}

		public void cancelaCFDIPruebasAsync(string nombreUsuario, string contrasena, string rfcEmisor, Guid[] listaUuid, string pfxBase64, string contrasenaPfx, object userState)
		{
			if (cancelaCFDIPruebasOperationCompleted == null)
			{
				cancelaCFDIPruebasOperationCompleted = OncancelaCFDIPruebasOperationCompleted;
			}
			InvokeAsync(global::h.a(1650504976), new object[6]
			{
				nombreUsuario,
				contrasena,
				rfcEmisor,
				listaUuid,
				pfxBase64,
				contrasenaPfx
			}, cancelaCFDIPruebasOperationCompleted, userState);
		}

		private void OncancelaCFDIPruebasOperationCompleted(object arg)
		{
			if (cancelaCFDIPruebasCompletedHandler != null)
			{
				InvokeCompletedEventArgs invokeCompletedEventArgs = (InvokeCompletedEventArgs)arg;
				cancelaCFDIPruebasCompletedHandler(this, new cancelaCFDIPruebasCompletedEventArgs(invokeCompletedEventArgs.Results, invokeCompletedEventArgs.Error, invokeCompletedEventArgs.Cancelled, invokeCompletedEventArgs.UserState));
			}
		}

		[SoapDocumentMethod("http://tempuri.org/obtieneNumeroCertificadoPAC", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
		public string obtieneNumeroCertificadoPAC()
		{
			return (string)Invoke(global::h.a(1650505081), new object[0])[0];
		}

		public void obtieneNumeroCertificadoPACAsync()
		{
			obtieneNumeroCertificadoPACAsync(null);
		}

		public void obtieneNumeroCertificadoPACAsync(object userState)
		{
			if (obtieneNumeroCertificadoPACOperationCompleted == null)
			{
				obtieneNumeroCertificadoPACOperationCompleted = OnobtieneNumeroCertificadoPACOperationCompleted;
			}
			InvokeAsync(global::h.a(1650505081), new object[0], obtieneNumeroCertificadoPACOperationCompleted, userState);
		}

		private void OnobtieneNumeroCertificadoPACOperationCompleted(object arg)
		{
			if (obtieneNumeroCertificadoPACCompletedHandler != null)
			{
				InvokeCompletedEventArgs invokeCompletedEventArgs = (InvokeCompletedEventArgs)arg;
				obtieneNumeroCertificadoPACCompletedHandler(this, new obtieneNumeroCertificadoPACCompletedEventArgs(invokeCompletedEventArgs.Results, invokeCompletedEventArgs.Error, invokeCompletedEventArgs.Cancelled, invokeCompletedEventArgs.UserState));
			}
		}

		[SoapDocumentMethod("http://tempuri.org/obtieneFecha", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
		public string obtieneFecha()
		{
			return (string)Invoke(global::h.a(1650505051), new object[0])[0];
		}

		public void obtieneFechaAsync()
		{
			obtieneFechaAsync(null);
		}

		public void obtieneFechaAsync(object userState)
		{
			if (obtieneFechaOperationCompleted == null)
			{
				obtieneFechaOperationCompleted = OnobtieneFechaOperationCompleted;
			}
			InvokeAsync(global::h.a(1650505051), new object[0], obtieneFechaOperationCompleted, userState);
		}

		private void OnobtieneFechaOperationCompleted(object arg)
		{
			if (obtieneFechaCompletedHandler != null)
			{
				InvokeCompletedEventArgs invokeCompletedEventArgs = (InvokeCompletedEventArgs)arg;
				obtieneFechaCompletedHandler(this, new obtieneFechaCompletedEventArgs(invokeCompletedEventArgs.Results, invokeCompletedEventArgs.Error, invokeCompletedEventArgs.Cancelled, invokeCompletedEventArgs.UserState));
			}
		}

		[SoapDocumentMethod("http://tempuri.org/recuperaComprobanteXML", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
		public IOAcuseTimbradoCfdi recuperaComprobanteXML(string nombreUsuario, string contrasena, string xml, string referencia, [XmlElement(IsNullable = true)] Guid? id_cliente)
		{
			return (IOAcuseTimbradoCfdi)Invoke(global::h.a(1650505038), new object[5]
			{
				nombreUsuario,
				contrasena,
				xml,
				referencia,
				id_cliente
			})[0];
		}

		public void recuperaComprobanteXMLAsync(string nombreUsuario, string contrasena, string xml, string referencia, Guid? id_cliente)
		{
			recuperaComprobanteXMLAsync(nombreUsuario, contrasena, xml, referencia, id_cliente, null);
		}

		public void recuperaComprobanteXMLAsync(string nombreUsuario, string contrasena, string xml, string referencia, Guid? id_cliente, object userState)
		{
			if (recuperaComprobanteXMLOperationCompleted == null)
			{
				recuperaComprobanteXMLOperationCompleted = OnrecuperaComprobanteXMLOperationCompleted;
			}
			InvokeAsync(global::h.a(1650505038), new object[5]
			{
				nombreUsuario,
				contrasena,
				xml,
				referencia,
				id_cliente
			}, recuperaComprobanteXMLOperationCompleted, userState);
		}

		private void OnrecuperaComprobanteXMLOperationCompleted(object arg)
		{
			if (recuperaComprobanteXMLCompletedHandler != null)
			{
				InvokeCompletedEventArgs invokeCompletedEventArgs = (InvokeCompletedEventArgs)arg;
				recuperaComprobanteXMLCompletedHandler(this, new recuperaComprobanteXMLCompletedEventArgs(invokeCompletedEventArgs.Results, invokeCompletedEventArgs.Error, invokeCompletedEventArgs.Cancelled, invokeCompletedEventArgs.UserState));
			}
		}

		[SoapDocumentMethod("http://tempuri.org/obtenerCFDIconReferencia", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
		public IOAcuseTimbradoCfdi obtenerCFDIconReferencia(string nombreUsuario, string contrasena, string xmlComprobante, string referencia, [XmlElement(IsNullable = true)] Guid? id_cliente)
		{
			return (IOAcuseTimbradoCfdi)Invoke(global::h.a(1650504875), new object[5]
			{
				nombreUsuario,
				contrasena,
				xmlComprobante,
				referencia,
				id_cliente
			})[0];
		}

		public void obtenerCFDIconReferenciaAsync(string nombreUsuario, string contrasena, string xmlComprobante, string referencia, Guid? id_cliente)
		{
			obtenerCFDIconReferenciaAsync(nombreUsuario, contrasena, xmlComprobante, referencia, id_cliente, null);
		}

		public void obtenerCFDIconReferenciaAsync(string nombreUsuario, string contrasena, string xmlComprobante, string referencia, Guid? id_cliente, object userState)
		{
			if (obtenerCFDIconReferenciaOperationCompleted == null)
			{
				obtenerCFDIconReferenciaOperationCompleted = OnobtenerCFDIconReferenciaOperationCompleted;
			}
			InvokeAsync(global::h.a(1650504875), new object[5]
			{
				nombreUsuario,
				contrasena,
				xmlComprobante,
				referencia,
				id_cliente
			}, obtenerCFDIconReferenciaOperationCompleted, userState);
		}

		private void OnobtenerCFDIconReferenciaOperationCompleted(object arg)
		{
			if (obtenerCFDIconReferenciaCompletedHandler != null)
			{
				InvokeCompletedEventArgs invokeCompletedEventArgs = (InvokeCompletedEventArgs)arg;
				obtenerCFDIconReferenciaCompletedHandler(this, new obtenerCFDIconReferenciaCompletedEventArgs(invokeCompletedEventArgs.Results, invokeCompletedEventArgs.Error, invokeCompletedEventArgs.Cancelled, invokeCompletedEventArgs.UserState));
			}
		}

		[SoapDocumentMethod("http://tempuri.org/obtenerInfoIntegrador", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
		public InfoIntegrador obtenerInfoIntegrador(string nombreUsuario, string contrasena, [XmlElement(IsNullable = true)] Guid? Id_Cliente_Integrador)
		{
			return (InfoIntegrador)Invoke(global::h.a(1650504842), new object[3]
			{
				nombreUsuario,
				contrasena,
				Id_Cliente_Integrador
			})[0];
		}

		public void obtenerInfoIntegradorAsync(string nombreUsuario, string contrasena, Guid? Id_Cliente_Integrador)
		{
			obtenerInfoIntegradorAsync(nombreUsuario, contrasena, Id_Cliente_Integrador, null);
		}

		public void obtenerInfoIntegradorAsync(string nombreUsuario, string contrasena, Guid? Id_Cliente_Integrador, object userState)
		{
			if (obtenerInfoIntegradorOperationCompleted == null)
			{
				obtenerInfoIntegradorOperationCompleted = OnobtenerInfoIntegradorOperationCompleted;
			}
			InvokeAsync(global::h.a(1650504842), new object[3]
			{
				nombreUsuario,
				contrasena,
				Id_Cliente_Integrador
			}, obtenerInfoIntegradorOperationCompleted, userState);
		}

		private void OnobtenerInfoIntegradorOperationCompleted(object arg)
		{
			if (obtenerInfoIntegradorCompletedHandler != null)
			{
				InvokeCompletedEventArgs invokeCompletedEventArgs = (InvokeCompletedEventArgs)arg;
				obtenerInfoIntegradorCompletedHandler(this, new obtenerInfoIntegradorCompletedEventArgs(invokeCompletedEventArgs.Results, invokeCompletedEventArgs.Error, invokeCompletedEventArgs.Cancelled, invokeCompletedEventArgs.UserState));
			}
		}

		[SoapDocumentMethod("http://tempuri.org/cancelaSAT", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
		public IOAcuseCancelacion cancelaSAT(string usuario, string contrasena, string xmlPeticionSAT)
		{
			return (IOAcuseCancelacion)Invoke(global::h.a(1650504950), new object[3]
			{
				usuario,
				contrasena,
				xmlPeticionSAT
			})[0];
		}

		public void cancelaSATAsync(string usuario, string contrasena, string xmlPeticionSAT)
		{
			cancelaSATAsync(usuario, contrasena, xmlPeticionSAT, null);
		}

		public void cancelaSATAsync(string usuario, string contrasena, string xmlPeticionSAT, object userState)
		{
			if (cancelaSATOperationCompleted == null)
			{
				cancelaSATOperationCompleted = OncancelaSATOperationCompleted;
			}
			InvokeAsync(global::h.a(1650504950), new object[3]
			{
				usuario,
				contrasena,
				xmlPeticionSAT
			}, cancelaSATOperationCompleted, userState);
		}

		private void OncancelaSATOperationCompleted(object arg)
		{
			if (cancelaSATCompletedHandler != null)
			{
				InvokeCompletedEventArgs invokeCompletedEventArgs = (InvokeCompletedEventArgs)arg;
				cancelaSATCompletedHandler(this, new cancelaSATCompletedEventArgs(invokeCompletedEventArgs.Results, invokeCompletedEventArgs.Error, invokeCompletedEventArgs.Cancelled, invokeCompletedEventArgs.UserState));
			}
		}

		[SoapDocumentMethod("http://tempuri.org/cancelaSATPruebas", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
		public IOAcuseCancelacion cancelaSATPruebas(string usuario, string contrasena, string xmlPeticionSAT)
		{
			return (IOAcuseCancelacion)Invoke(global::h.a(1650504935), new object[3]
			{
				usuario,
				contrasena,
				xmlPeticionSAT
			})[0];
		}

		public void cancelaSATPruebasAsync(string usuario, string contrasena, string xmlPeticionSAT)
		{
			cancelaSATPruebasAsync(usuario, contrasena, xmlPeticionSAT, null);
		}

		public void cancelaSATPruebasAsync(string usuario, string contrasena, string xmlPeticionSAT, object userState)
		{
			if (cancelaSATPruebasOperationCompleted == null)
			{
				cancelaSATPruebasOperationCompleted = OncancelaSATPruebasOperationCompleted;
			}
			InvokeAsync(global::h.a(1650504935), new object[3]
			{
				usuario,
				contrasena,
				xmlPeticionSAT
			}, cancelaSATPruebasOperationCompleted, userState);
		}

		private void OncancelaSATPruebasOperationCompleted(object arg)
		{
			if (cancelaSATPruebasCompletedHandler != null)
			{
				InvokeCompletedEventArgs invokeCompletedEventArgs = (InvokeCompletedEventArgs)arg;
				cancelaSATPruebasCompletedHandler(this, new cancelaSATPruebasCompletedEventArgs(invokeCompletedEventArgs.Results, invokeCompletedEventArgs.Error, invokeCompletedEventArgs.Cancelled, invokeCompletedEventArgs.UserState));
			}
		}

		public new void CancelAsync(object userState)
		{
			base.CancelAsync(userState);
		}

		private bool IsLocalFileSystemWebService(string url)
		{
			if (url == null || url == string.Empty)
			{
				return false;
			}
			Uri uri = new Uri(url);
			if (uri.Port >= 1024 && string.Compare(uri.Host, global::h.a(1650523008), StringComparison.OrdinalIgnoreCase) == 0)
			{
				return true;
			}
			return false;
		}
	}
}
