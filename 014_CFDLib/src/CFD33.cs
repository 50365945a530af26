/*
 * Turns a Comprobante into a sealed invoice result. It rejects invoice dates on or after the
 * private key's expiry, stamps certificate and folio data, and fills in a midnight time with the
 * current clock time. It then validates and cleans fields, builds the original string, optionally
 * signs it with SHA-256 and renders the XML, which can be saved to disk. The short overload
 * forwards with a default ConfiguracionEntity.
 */
using CFDLib.Bussines;
using CFDLib.Entities;
using EvreraLib.CFDIHandler;
using System;
using System.Collections.Generic;
using System.Configuration;
using System.IO;
using Cryptography.Components;
using CFDLib.Entities.Cfd33;

namespace CFDLib
{
	// Token: 0x02000003 RID: 3
	public partial class CFD33
	{
		// Token: 0x04000006 RID: 6
		private FacturakCFDIService.Service servicio;

		// Token: 0x04000005 RID: 5
		private List<string> lista;

		// Token: 0x06000006 RID: 6 RVA: 0x00002108 File Offset: 0x00000308
		public CfdEntity GeneraFacturaEx(CertificadoEntity Certificado, FoliosEntity Folios, Comprobante Comprobante, string PrivateKeyPath, string XmlFilePath, bool EnProduccion)
		{
			// A freshly constructed ConfiguracionEntity supplies the decimals, signing and
			// validation settings, so these follow its defaults.
			return this.GeneraFacturaEx(Certificado, Folios, Comprobante, PrivateKeyPath, XmlFilePath, new ConfiguracionEntity(), EnProduccion);
		}

		// Token: 0x06000007 RID: 7 RVA: 0x00002718 File Offset: 0x00000918
		public CfdEntity GeneraFacturaEx(CertificadoEntity Certificado, FoliosEntity Folios, Comprobante Comprobante, string PrivateKeyPath, string XmlFilePath, ConfiguracionEntity Configuration, bool EnProduccion)
		{
			CfdEntity cfdEntity = new CfdEntity();
			FirebirdCryptography firebirdCryptography = new FirebirdCryptography
			{
				PrivateKeySize = Certificado.PrivateKeyLength
			};
			DateTime date = firebirdCryptography.GetDateOfExpiry(PrivateKeyPath);
			// The comparison is inclusive, so an invoice dated exactly at the key's expiry is
			// rejected as well.
			bool flag = Comprobante.Fecha >= date;
			if (flag)
			{
				throw new Exception("La fecha del comprobante es posterior a la vigencia de la Llave Privada, certificado vencido");
			}
			Comprobante.NoCertificado = Certificado.SerialNumber;
			Comprobante.Certificado = Certificado.Data;
			Comprobante.Serie = Folios.Serie;
			long num = Folios.NextFolio;
			Comprobante.Folio = num.ToString();
			// A time of exactly 00:00:00 counts as date-only: with the clock at 14:05:30, the same
			// day at 14:05:30 is used instead.
			bool flag2 = Comprobante.Fecha.Hour == 0 && Comprobante.Fecha.Minute == 0 && Comprobante.Fecha.Second == 0;
			if (flag2)
			{
				DateTime now = DateTime.Now;
				Comprobante.Fecha = new DateTime(Comprobante.Fecha.Year, Comprobante.Fecha.Month, Comprobante.Fecha.Day, now.Hour, now.Minute, now.Second);
			}
			cfdEntity.Version = Comprobante.Version;
			cfdEntity.NoCertificado = Comprobante.NoCertificado;
			cfdEntity.Serie = Comprobante.Serie;
			cfdEntity.Folio = Folios.NextFolio;
			VerificarCamposMandatorios(Comprobante, Configuration);
			// The cleaned result replaces Comprobante, so every later step works on that returned
			// object.
			Comprobante = VerificaCaracteresEspeciales(Comprobante, Configuration);
			// The test suffix is added before the original string is built, so it becomes part of
			// the signed chain.
			bool flag3 = !EnProduccion;
			if (flag3)
			{
				Comprobante.Emisor.Nombre += " SOLO PRUEBAS";
				Comprobante.Receptor.Nombre += " SOLO PRUEBAS";
			}
			Comprobante.CadenaOriginal = GeneraCadena(Comprobante, Configuration.CantidadDecimalesEnCFD, Configuration);
			cfdEntity.CadenaOriginal = Comprobante.CadenaOriginal;
			bool sellarComprobante = Configuration.SellarComprobante;
			// When signing is off, Sello is not set here before the XML is generated.
			if (sellarComprobante)
			{
				Comprobante.Sello = firebirdCryptography.EncryptDataSHA256(Comprobante.CadenaOriginal, PrivateKeyPath);
				cfdEntity.Sello = Comprobante.Sello;
			}
			cfdEntity.Xml = GeneraArchivoXml(Comprobante, Configuration.CantidadDecimalesEnCFD, Configuration);
			bool flag4 = !string.IsNullOrEmpty(XmlFilePath);
			if (flag4)
			{
				FacturaHandler facturaHandler = new FacturaHandler();
				facturaHandler.GrabarArchivoXml(XmlFilePath, cfdEntity.Xml);
				cfdEntity.CFDXML = facturaHandler.GetArchivoXmlEx(cfdEntity.Xml);
				int num2 = cfdEntity.CFDXML.IndexOf("<cfdi:Comprobante");
				// Text before the root element is cut only when it is found past position 0; at 0
				// or not found (-1) the string is kept whole.
				bool flag5 = num2 > 0;
				if (flag5)
				{
					cfdEntity.CFDXML = cfdEntity.CFDXML.Substring(num2, cfdEntity.CFDXML.Length - num2);
				}
			}
			return cfdEntity;
		}
	}
}
