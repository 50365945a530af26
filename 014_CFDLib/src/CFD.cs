/*
 * Builds a signed invoice from a ComprobanteEntity. It checks the private key's expiry date,
 * validates mandatory fields through FacturaHandler, builds the original string, signs it, renders
 * the XML and optionally saves it to a file. GeneraFacturaEx first copies certificate and folio
 * data into the comprobante and uses the configured decimal count. GeneraFactura stamps the
 * current time, uses two decimals and always signs. The original string must be built after the
 * field checks and before signing, and the XML is generated only after Sello has been assigned.
 */
using System;

using CFDLib.Bussines;
using CFDLib.Entities;

namespace CFDLib
{
    public class CFD
    {
        /// <summary>
        /// Delegates to the full overload with a freshly constructed default ConfiguracionEntity.
        /// </summary>
        public CfdEntity GeneraFacturaEx(CertificadoEntity Certificado,
            FoliosEntity Folios, ComprobanteEntity Comprobante, string PrivateKeyPath, string XmlFilePath)
        {
            return this.GeneraFacturaEx(Certificado, Folios, Comprobante, PrivateKeyPath, XmlFilePath
                , new ConfiguracionEntity());
        }

        public CfdEntity GeneraFacturaEx(CertificadoEntity Certificado,
            FoliosEntity Folios, ComprobanteEntity Comprobante, string PrivateKeyPath, string XmlFilePath
            , ConfiguracionEntity Configuration)
        {
            try
            {
                Cryptography.Components.FirebirdCryptography cryptography = new Cryptography.Components.FirebirdCryptography();

                DateTime expireData = cryptography.GetDateOfExpiry(PrivateKeyPath);

                // Expiry is compared against the invoice date, not the clock, and an equal
                // timestamp already counts as expired.
                if (Comprobante.Fecha >= expireData)
                {
                    throw new Exception("El Certificado de Sello Digital se encuentra vencido");
                }
                // These assignments modify the caller's Comprobante object, overwriting whatever
                // certificate, series, folio and approval values it carried.
                Comprobante.NoCertificado = Certificado.SerialNumber;
                Comprobante.Certificado = Certificado.Data;
                Comprobante.Serie = Folios.Serie;
                Comprobante.Folio = Folios.NextFolio;
                Comprobante.NoAprobacion = Folios.ApprovalNumber;
                Comprobante.AnoAprobacion = Folios.ApprovalYear;

                // El resultado del objeto CFD
                CfdEntity cfdResult = new CfdEntity();
                cfdResult.Version = Comprobante.Version;
                cfdResult.NoCertificado = Comprobante.NoCertificado;
                cfdResult.Serie = Comprobante.Serie;
                // The folio is read from Folios.NextFolio here, the same value already assigned to
                // Comprobante.Folio.
                cfdResult.Folio = Folios.NextFolio;
                cfdResult.ApprovalNumber = Comprobante.NoAprobacion;
                cfdResult.ApprovalYear = Comprobante.AnoAprobacion;


                FacturaHandler cfdFactory = new FacturaHandler();

                cfdFactory.VerificarCamposMandatorios(Comprobante, Configuration);

                // Se procesan los campos del comprobante para convertir los caracteres que no soporte el SAT
                ComprobanteEntity Comprobant2 = cfdFactory.VerificaCaracteresEspeciales(Comprobante, Configuration);
                // Every later step works on the object returned by the character conversion, so
                // the signature covers the converted text.
                Comprobante = Comprobant2;

                // The decimal count comes from the configuration, and the same value is passed
                // again when the XML is generated.
                Comprobante.CadenaOriginal = cfdFactory.GeneraCadena(Comprobante
                    , Configuration.CantidadDecimalesEnCFD, Configuration);
                cfdResult.CadenaOriginal = Comprobante.CadenaOriginal;

                // When sealing is disabled, Sello is left as it was and cfdResult.Sello is never
                // assigned.
                if (Configuration.SellarComprobante)
                {
                    // The algorithm depends on the invoice year. A date of 31 December 2010 uses
                    // EncryptData, while 1 January 2011 uses EncryptDataSHA1.
                    if (Comprobante.Fecha.Year >= 2011)  // Dado que se utilizara a partir de 2011 se pone esta validacion
                    {
                        Comprobante.Sello = cryptography.EncryptDataSHA1(Comprobante.CadenaOriginal, PrivateKeyPath);
                    }
                    else
                    {
                        Comprobante.Sello = cryptography.EncryptData(Comprobante.CadenaOriginal, PrivateKeyPath);
                    }
                    cfdResult.Sello = Comprobante.Sello;
                }

                // Generar el archivo XML
                cfdResult.Xml = cfdFactory.GeneraArchivoXml(Comprobante, Configuration.CantidadDecimalesEnCFD, Configuration);


                // CFDXML is filled only when a file path is supplied, because it is read back from
                // the saved output.
                if (!string.IsNullOrEmpty(XmlFilePath))
                {
                    cfdFactory.GrabarArchivoXml(XmlFilePath, cfdResult.Xml);

                    cfdResult.CFDXML = cfdFactory.GetArchivoXmlEx(cfdResult.Xml);

                    int i = cfdResult.CFDXML.IndexOf("<cfd:Comprobante");

                    // Only a match past position 0 cuts off the text before the root element. A
                    // match at 0, or no match (-1), leaves the string whole.
                    if (i > 0)
                    {
                        cfdResult.CFDXML = cfdResult.CFDXML.Substring(i, cfdResult.CFDXML.Length - i);
                    }
                }

                return cfdResult;
            }
            catch (Exception oException)
            {
                throw oException;
            }
        }

        public CfdEntity GeneraFactura(ComprobanteEntity comprobante,
            string privateKeyPath, string xmlFilePath, ConfiguracionEntity configuracion)
        {
            try
            {
                // The invoice date is overwritten with the current time, so the year check below
                // depends on when the call runs.
                comprobante.Fecha = DateTime.Now;

                Cryptography.Components.FirebirdCryptography cryptography = new Cryptography.Components.FirebirdCryptography();

                DateTime expireData = cryptography.GetDateOfExpiry(privateKeyPath);

                // Unlike GeneraFacturaEx, this check uses the clock. Because Fecha was just set to
                // the current time, both comparisons give practically the same result.
                if (DateTime.Now >= expireData)
                {
                    throw new Exception("El Certificado de Sello Digital se encuentra vencido");
                }


                // Instanciar el manejador de facturas
                FacturaHandler cfdFactory = new FacturaHandler();

                cfdFactory.VerificarCamposMandatorios(comprobante, configuracion);

                // This path skips the special-character conversion and always uses two decimals,
                // whatever the configuration says.
                comprobante.CadenaOriginal = cfdFactory.GeneraCadena(comprobante, 2, configuracion);

                CfdEntity cfdResult = new CfdEntity();
                cfdResult.CadenaOriginal = comprobante.CadenaOriginal;

                // Generar el archivo XML
                if (comprobante.Fecha.Year >= 2011)
                {
                    comprobante.Sello = cryptography.EncryptDataSHA1(comprobante.CadenaOriginal, privateKeyPath);
                }
                else
                {
                    comprobante.Sello = cryptography.EncryptData(comprobante.CadenaOriginal, privateKeyPath);
                }
                cfdResult.Sello = comprobante.Sello;

                cfdResult.Xml = cfdFactory.GeneraArchivoXml(comprobante, 2, configuracion);

                // Without a path, the XML is only returned in cfdResult.Xml, and CFDXML stays
                // unset on this path.
                if (!string.IsNullOrEmpty(xmlFilePath))
                {
                    cfdFactory.GrabarArchivoXml(xmlFilePath, cfdResult.Xml);
                }

                return cfdResult;
            }
            catch (Exception oException)
            {
                throw oException;
            }
        }
    }
}
