using System;
using System.Collections.Generic;
using System.IO;
using System.Security.Cryptography;
using System.Text;
using System.Xml;
using CFDLib.Bussines;
using CFDLib.Entities;
using CFDLib.Entities.Cfd33;
using CFDLib.Enumerations;
using Cryptography.Entities;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace CFDLib.Tests
{
    public class InvoiceTests
    {
        private const string Number = "30001000000400002434";

        private static bool SealVerifies(TestCertificate csd, string chain, string seal, HashAlgorithm hash)
        {
            RSACryptoServiceProvider publicKey = (RSACryptoServiceProvider)csd.Load().PublicKey.Key;
            return publicKey.VerifyData(Encoding.UTF8.GetBytes(chain), hash, Convert.FromBase64String(seal));
        }

        private static CertificadoEntity Certificado(CertificateInfo info)
        {
            return new CertificadoEntity { SerialNumber = info.SerialNumber, Data = info.Data, PrivateKeyLength = info.PrivateKeyLength, Active = true };
        }

        private static Comprobante Comprobante33(DateTime fecha)
        {
            Traslado traslado = new Traslado { Base = 100m, Impuesto = "002", TipoFactor = "Tasa", TasaOCuota = 0.16m, Importe = 16m };
            return new Comprobante
            {
                Version = "3.3",
                Fecha = fecha,
                FormaPago = "01",
                SubTotal = 100m,
                Moneda = "MXN",
                Total = 116m,
                TipoDeComprobante = "I",
                MetodoPago = "PUE",
                LugarExpedicion = "06600",
                Emisor = new Emisor { Rfc = "AAA010101AAA", Nombre = "EMPRESA DE PRUEBA", RegimenFiscal = "601" },
                Receptor = new Receptor { Rfc = "XAXX010101000", Nombre = "PUBLICO EN GENERAL", UsoCFDI = "G03" },
                Conceptos = new Conceptos
                {
                    Concepto = new List<Concepto>
                    {
                        new Concepto
                        {
                            ClaveProdServ = "01010101", Cantidad = 1m, ClaveUnidad = "H87", Unidad = "Pieza",
                            Descripcion = "Producto de prueba", ValorUnitario = 100m, Importe = 100m,
                            Impuestos = new Impuestos { Traslados = new Traslados { Traslado = new List<Traslado> { traslado } } }
                        }
                    }
                },
                Impuestos = new Impuestos
                {
                    TotalImpuestosTraslados = 16m,
                    Traslados = new Traslados { Traslado = new List<Traslado> { new Traslado { Impuesto = "002", TipoFactor = "Tasa", TasaOCuota = 0.16m, Importe = 16m } } }
                }
            };
        }

        private static ComprobanteEntity Comprobante(string version, DateTime fecha)
        {
            return new ComprobanteEntity
            {
                Version = version,
                Fecha = fecha,
                FormaDePago = "PAGO EN UNA SOLA EXHIBICION",
                MetodoDePago = "EFECTIVO",
                LugarExpedicion = "MEXICO, DISTRITO FEDERAL",
                SubTotal = 100,
                Total = 116,
                Moneda = "MXN",
                TipoDeComprobante = enumTipoDeComprobante.ingreso,
                Emisor = new EmisorEntity
                {
                    RFC = "AAA010101AAA",
                    Nombre = "EMPRESA DE PRUEBA",
                    RegimenFiscal = "REGIMEN GENERAL DE LEY",
                    DomicilioFiscal = new UbicacionEntity { Calle = "REFORMA", NoExterior = "1", Municipio = "CUAUHTEMOC", Estado = "DISTRITO FEDERAL", Pais = "MEXICO", CodigoPostal = "06600" }
                },
                Receptor = new ReceptorEntity { RFC = "XAXX010101000", Nombre = "PUBLICO EN GENERAL", Domicilio = new UbicacionEntity { Pais = "MEXICO" } },
                Conceptos = new List<ConceptoEntity>
                {
                    new ConceptoEntity { Cantidad = 1, Unidad = "PIEZA", Descripcion = "PRODUCTO DE PRUEBA", ValorUnitario = 100, Importe = 100 }
                },
                Impuestos = new ImpuestosEntity
                {
                    Traslados = new List<TrasladoEntity> { new TrasladoEntity { Impuesto = enumImpuestoTraslado.IVA, Tasa = 16, Importe = 16 } },
                    TotalImpuestosTrasladados = 16
                }
            };
        }

        [Fact]
        public void Cfdi33IsBuiltAndSealedWithTheCsdKey()
        {
            TestCertificate csd = new TestCertificate(2048, Number, DateTime.Now.AddYears(1));
            CertificateInfo info;
            string keyFile = csd.Import(out info);
            string xmlFile = Path.Combine(csd.Folder, "cfdi.xml");
            Comprobante comprobante = Comprobante33(DateTime.Now.AddMinutes(-1));
            comprobante.CondicionesDePago = "CONTADO";
            comprobante.TipoCambio = 1m;
            comprobante.Complemento = new Complemento();

            CfdEntity cfd = new CFD33().GeneraFacturaEx(Certificado(info), new FoliosEntity { Serie = "A", NextFolio = 15 }, comprobante,
                keyFile, xmlFile, new ConfiguracionEntity { SellarComprobante = true, CantidadDecimalesEnCFD = 2 }, true);

            Assert.Contains("AAA010101AAA", cfd.CadenaOriginal);
            Assert.Contains(Number, cfd.CadenaOriginal);
            Assert.True(SealVerifies(csd, cfd.CadenaOriginal, cfd.Sello, new SHA256CryptoServiceProvider()));

            XmlDocument xml = new XmlDocument();
            xml.Load(xmlFile);
            XmlElement root = xml.DocumentElement;
            Assert.Equal("Comprobante", root.LocalName);
            Assert.Equal("http://www.sat.gob.mx/cfd/3", root.NamespaceURI);
            Assert.Equal(cfd.Sello, root.GetAttribute("Sello"));
            Assert.Equal(Number, root.GetAttribute("NoCertificado"));
            Assert.Equal(info.Data, root.GetAttribute("Certificado"));
            Assert.Equal("A", root.GetAttribute("Serie"));
            Assert.Equal("15", root.GetAttribute("Folio"));
            Assert.Equal("116.00", root.GetAttribute("Total"));
            // cfdv33.xsd's names of the Comprobante attributes this invoice carries, and no others
            List<string> written = new List<string>();
            foreach (XmlAttribute attribute in root.Attributes)
            {
                if (attribute.Prefix != "xmlns" && attribute.NamespaceURI != "http://www.w3.org/2001/XMLSchema-instance")
                    written.Add(attribute.Name);
            }
            written.Sort(StringComparer.Ordinal);
            string[] schemaNames = { "Certificado", "CondicionesDePago", "Fecha", "Folio", "FormaPago", "LugarExpedicion", "MetodoPago", "Moneda",
                "NoCertificado", "Sello", "Serie", "SubTotal", "TipoCambio", "TipoDeComprobante", "Total", "Version" };
            Assert.Equal(schemaNames, written);
            Assert.Equal("I", root.GetAttribute("TipoDeComprobante"));
            XmlNamespaceManager ns = new XmlNamespaceManager(xml.NameTable);
            ns.AddNamespace("cfdi", "http://www.sat.gob.mx/cfd/3");
            Assert.Equal("AAA010101AAA", ((XmlElement)root.SelectSingleNode("cfdi:Emisor", ns)).GetAttribute("Rfc"));
            Assert.Equal("16.00", ((XmlElement)root.SelectSingleNode("cfdi:Impuestos", ns)).GetAttribute("TotalImpuestosTrasladados"));
            Assert.StartsWith("<cfdi:Comprobante", cfd.CFDXML);
        }

        [Fact]
        public void Cfdi33IsRejectedWhenDatedAfterTheCertificateExpires()
        {
            DateTime notAfter = DateTime.Now.AddDays(10);
            TestCertificate csd = new TestCertificate(2048, Number, notAfter);
            CertificateInfo info;
            string keyFile = csd.Import(out info);
            Comprobante comprobante = Comprobante33(notAfter.AddDays(1));

            Exception error = Assert.Throws<Exception>(() => new CFD33().GeneraFacturaEx(Certificado(info), new FoliosEntity { Serie = "A", NextFolio = 15 },
                comprobante, keyFile, null, new ConfiguracionEntity { SellarComprobante = true }, true));
            Assert.Contains("vencido", error.Message);
            Assert.Null(comprobante.Sello);
        }

        [Fact]
        public void Cfdi33WithoutMandatoryFieldsIsNotSealed()
        {
            TestCertificate csd = new TestCertificate(2048, Number, DateTime.Now.AddYears(1));
            CertificateInfo info;
            string keyFile = csd.Import(out info);
            Comprobante comprobante = Comprobante33(DateTime.Now.AddMinutes(-1));
            comprobante.Receptor.Rfc = string.Empty;

            Assert.Throws<Exception>(() => new CFD33().GeneraFacturaEx(Certificado(info), new FoliosEntity { Serie = "A", NextFolio = 15 },
                comprobante, keyFile, null, new ConfiguracionEntity { SellarComprobante = true }, true));
            Assert.Null(comprobante.Sello);
        }

        [Fact]
        public void Cfdi33WithoutComplementoKeepsItsPaymentConditions()
        {
            TestCertificate csd = new TestCertificate(2048, Number, DateTime.Now.AddYears(1));
            CertificateInfo info;
            string keyFile = csd.Import(out info);
            Comprobante comprobante = Comprobante33(DateTime.Now.AddMinutes(-1));
            comprobante.CondicionesDePago = "CONTADO";

            CfdEntity cfd = new CFD33().GeneraFacturaEx(Certificado(info), new FoliosEntity { Serie = "A", NextFolio = 15 }, comprobante,
                keyFile, null, new ConfiguracionEntity { SellarComprobante = true, CantidadDecimalesEnCFD = 2 }, true);

            XmlDocument xml = new XmlDocument();
            xml.Load(new MemoryStream(cfd.Xml));
            Assert.Equal("CONTADO", xml.DocumentElement.GetAttribute("CondicionesDePago"));
        }

        [Fact]
        public void Cfdi33WithWithholdingsAndAnEmptyTransfersBlockIsSealed()
        {
            TestCertificate csd = new TestCertificate(2048, Number, DateTime.Now.AddYears(1));
            CertificateInfo info;
            string keyFile = csd.Import(out info);
            Comprobante comprobante = Comprobante33(DateTime.Now.AddMinutes(-1));
            comprobante.Impuestos = new Impuestos
            {
                TotalImpuestosRetenidos = 10m,
                Retenciones = new Retenciones { Retencion = new List<Retencion> { new Retencion { Impuesto = "001", Importe = 10m } } },
                Traslados = new Traslados()
            };

            CfdEntity cfd = new CFD33().GeneraFacturaEx(Certificado(info), new FoliosEntity { Serie = "A", NextFolio = 15 }, comprobante,
                keyFile, null, new ConfiguracionEntity { SellarComprobante = true, CantidadDecimalesEnCFD = 2 }, true);

            Assert.True(SealVerifies(csd, cfd.CadenaOriginal, cfd.Sello, new SHA256CryptoServiceProvider()));
            XmlDocument xml = new XmlDocument();
            xml.Load(new MemoryStream(cfd.Xml));
            XmlNamespaceManager ns = new XmlNamespaceManager(xml.NameTable);
            ns.AddNamespace("cfdi", "http://www.sat.gob.mx/cfd/3");
            XmlElement impuestos = (XmlElement)xml.DocumentElement.SelectSingleNode("cfdi:Impuestos", ns);
            Assert.Equal("10.00", impuestos.GetAttribute("TotalImpuestosRetenidos"));
            Assert.Equal("001", ((XmlElement)impuestos.SelectSingleNode("cfdi:Retenciones/cfdi:Retencion", ns)).GetAttribute("Impuesto"));
        }

        [Fact]
        public void Cfd22IsBuiltAndSealedWithSha1()
        {
            TestCertificate csd = new TestCertificate(1024, Number, DateTime.Now.AddYears(1));
            CertificateInfo info;
            string keyFile = csd.Import(out info);
            string xmlFile = Path.Combine(csd.Folder, "cfd.xml");
            ComprobanteEntity comprobante = Comprobante("2.2", new DateTime(2013, 5, 2, 10, 30, 0));

            CfdEntity cfd = new CFD().GeneraFacturaEx(Certificado(info), new FoliosEntity { Serie = "A", NextFolio = 15, ApprovalNumber = 12345, ApprovalYear = 2012 },
                comprobante, keyFile, xmlFile, new ConfiguracionEntity { SellarComprobante = true, CantidadDecimalesEnCFD = 2 });

            Assert.StartsWith("||2.2|A|15|2013-05-02T10:30:00|12345|2012|ingreso|PAGO EN UNA SOLA EXHIBICION|100.00|MXN|116.00|EFECTIVO|", cfd.CadenaOriginal);
            Assert.EndsWith("|IVA|16.00|16.00|16.00||", cfd.CadenaOriginal);
            Assert.True(SealVerifies(csd, cfd.CadenaOriginal, cfd.Sello, new SHA1CryptoServiceProvider()));

            XmlDocument xml = new XmlDocument();
            xml.Load(xmlFile);
            Assert.Equal("http://www.sat.gob.mx/cfd/2", xml.DocumentElement.NamespaceURI);
            Assert.Equal(cfd.Sello, xml.DocumentElement.GetAttribute("sello"));
            Assert.Equal(Number, xml.DocumentElement.GetAttribute("noCertificado"));
        }

        [Fact]
        public void Cfd22BuiltByGeneraFacturaIsSealedWithSha1()
        {
            TestCertificate csd = new TestCertificate(1024, Number, DateTime.Now.AddYears(1));
            CertificateInfo info;
            string keyFile = csd.Import(out info);
            ComprobanteEntity comprobante = Comprobante("2.2", DateTime.Now);
            comprobante.Serie = "A";
            comprobante.Folio = 15;
            comprobante.NoAprobacion = 12345;
            comprobante.AnoAprobacion = 2012;
            comprobante.NoCertificado = info.SerialNumber;
            comprobante.Certificado = info.Data;

            CfdEntity cfd = new CFD().GeneraFactura(comprobante, keyFile, null, new ConfiguracionEntity());

            Assert.StartsWith("||2.2|A|15|", cfd.CadenaOriginal);
            Assert.True(SealVerifies(csd, cfd.CadenaOriginal, cfd.Sello, new SHA1CryptoServiceProvider()));
        }

        [Fact]
        public void Cfdi32PayrollWritesOneSubContratacionPerEntry()
        {
            ComprobanteEntity comprobante = Comprobante("3.2", DateTime.Now);
            Entities.Complementos.Nomina12.NominaEntity nomina = new Entities.Complementos.Nomina12.NominaEntity
            {
                TipoNomina = "O", FechaPago = new DateTime(2020, 1, 15), FechaInicialPago = new DateTime(2020, 1, 1), FechaFinalPago = new DateTime(2020, 1, 15), NumDiasPagados = 15,
                Receptor = new Entities.Complementos.Nomina12.ReceptorEntity
                {
                    Curp = "XEXX010101HNEXXXA4", FechaInicioRelLaboral = new DateTime(2015, 1, 1), Antigüedad = "P264W", TipoContrato = "01", TipoRegimen = "02",
                    NumEmpleado = "7", PeriodicidadPago = "04", ClaveEntFed = "DIF",
                    SubContrataciones = new List<Entities.Complementos.Nomina12.SubContratacionEntity>
                    {
                        new Entities.Complementos.Nomina12.SubContratacionEntity { RfcLabora = "AAA010101AAA", PorcentajeTiempo = 60 },
                        new Entities.Complementos.Nomina12.SubContratacionEntity { RfcLabora = "BBB010101BBB", PorcentajeTiempo = 40 }
                    }
                }
            };
            comprobante.Complemento = new ComplementoEntity { NominaEntity12 = new List<Entities.Complementos.Nomina12.NominaEntity> { nomina } };

            byte[] written = new CFD3().GeneraArchivoXml(comprobante, 2, new ConfiguracionEntity());

            XmlDocument xml = new XmlDocument();
            xml.LoadXml(Encoding.UTF8.GetString(written).TrimStart('\uFEFF'));
            XmlNodeList subContrataciones = xml.GetElementsByTagName("SubContratacion", "http://www.sat.gob.mx/nomina12");
            Assert.Equal(2, subContrataciones.Count);
            Assert.Equal("BBB010101BBB", ((XmlElement)subContrataciones[1]).GetAttribute("RfcLaboral"));
        }

        [Fact]
        public void Cfdi32UsedVehicleWithCustomsNumberIsNamespaceWellFormed()
        {
            ComprobanteEntity comprobante = Comprobante("3.2", DateTime.Now);
            comprobante.Complemento = new ComplementoEntity
            {
                VehiculoUsado = new Entities.Complementos.VehiculoUsadoEntity
                {
                    MontoAdquisicion = 90000, MontoEnajenacion = 100, ClaveVehicular = "0010101", Marca = "MARCA", Tipo = "SEDAN", Modelo = "2015", Valor = 90000,
                    AduanaNumero = "1234567", AduanaFecha = new DateTime(2015, 3, 1), Aduana = "NUEVO LAREDO"
                }
            };

            byte[] written = new CFD3().GeneraArchivoXml(comprobante, 2, new ConfiguracionEntity());

            XmlDocument xml = new XmlDocument();
            xml.LoadXml(Encoding.UTF8.GetString(written).TrimStart('\uFEFF'));
            XmlElement registro = (XmlElement)xml.GetElementsByTagName("RegistroAduana", "http://www.sat.gob.mx/registroaduana")[0];
            Assert.Equal("1234567", registro.GetAttribute("numero"));
        }

        [Fact]
        public void Cfdi32IsBuiltAndSealed()
        {
            TestCertificate csd = new TestCertificate(2048, Number, DateTime.Now.AddYears(1));
            CertificateInfo info;
            string keyFile = csd.Import(out info);
            string xmlFile = Path.Combine(csd.Folder, "cfdi32.xml");
            ComprobanteEntity comprobante = Comprobante("3.2", DateTime.Now);

            CfdEntity cfd = new CFD3().GeneraFacturaEx(Certificado(info), new FoliosEntity { Serie = "A", NextFolio = 15 },
                comprobante, keyFile, xmlFile, new ConfiguracionEntity { SellarComprobante = true, CantidadDecimalesEnCFD = 2 });

            Assert.StartsWith("||3.2|A|15|", cfd.CadenaOriginal);
            Assert.True(SealVerifies(csd, cfd.CadenaOriginal, cfd.Sello, new SHA1CryptoServiceProvider()));
            XmlDocument xml = new XmlDocument();
            xml.Load(xmlFile);
            Assert.Equal(cfd.Sello, xml.DocumentElement.GetAttribute("sello"));
        }

        [Fact]
        public void StampIsReadFromAStampedCfdiAndMissingFromAProviderError()
        {
            string stamped = "<?xml version=\"1.0\" encoding=\"utf-8\"?><cfdi:Comprobante xmlns:cfdi=\"http://www.sat.gob.mx/cfd/3\" Version=\"3.3\"><cfdi:Complemento>"
                + "<tfd:TimbreFiscalDigital xmlns:tfd=\"http://www.sat.gob.mx/TimbreFiscalDigital\" Version=\"1.1\" UUID=\"6F1D5C8E-3A1B-4C2D-9E8F-0A1B2C3D4E5F\""
                + " FechaTimbrado=\"2018-03-01T12:00:00\" SelloCFD=\"abc\" NoCertificadoSAT=\"20001000000300022323\" SelloSAT=\"def\"/></cfdi:Complemento></cfdi:Comprobante>";
            FacturaHandler handler = new FacturaHandler();

            TimbreFiscalDigitalEntity timbre = handler.GetTimbreFiscalDigital(stamped);
            Assert.Equal("6F1D5C8E-3A1B-4C2D-9E8F-0A1B2C3D4E5F", timbre.UUID);
            Assert.Equal(new DateTime(2018, 3, 1, 12, 0, 0), timbre.FechaTimbrado);
            Assert.Equal("20001000000300022323", timbre.noCertificadoSAT);
            Assert.Equal("def", timbre.selloSAT);

            Assert.True(string.IsNullOrEmpty(handler.GetTimbreFiscalDigital("301 - XML mal formado").UUID));
        }

        [Fact]
        public void ImportedSealIsCheckedAgainstTheCertificate()
        {
            TestCertificate csd = new TestCertificate(2048, Number, DateTime.Now.AddYears(1));
            CertificateInfo info;
            string keyFile = csd.Import(out info);
            string certificateFile = Path.Combine(csd.Folder, "certificado.txt");
            File.WriteAllText(certificateFile, Environment.NewLine + info.Data);
            string chain = "||3.3|A|15|2018-03-01T12:00:00|AAA010101AAA||";
            string seal = new Cryptography.Components.FirebirdCryptography { PrivateKeySize = 2048 }.EncryptDataSHA256(chain, keyFile);
            FacturaHandler handler = new FacturaHandler();

            Assert.True(handler.ValidateCertificate(certificateFile));
            Assert.Equal("SHA256", handler.ValidateData(certificateFile, chain, seal));
            Assert.Equal(string.Empty, handler.ValidateData(certificateFile, chain.Replace("15", "16"), seal));
        }
            [Fact]
        public void RetencionIsBuiltWithItsComplementAndSealed()
        {
            TestCertificate csd = new TestCertificate(2048, Number, DateTime.Now.AddYears(1));
            CertificateInfo info;
            string keyFile = csd.Import(out info);
            Entities.Retenciones.RetencionesEntity retencion = new Entities.Retenciones.RetencionesEntity
            {
                Retenciones = new Entities.Retenciones.BaseRetencionEntity { Version = "1.0", FechaExp = DateTime.Now.AddMinutes(-1), CveRetenc = "14" },
                Emisor = new Entities.Retenciones.EmisorEntity { RFCEmisor = "AAA010101AAA", NomDenRazSocE = "EMPRESA  DE PRUEBA" },
                Receptor = new Entities.Retenciones.ReceptorEntity { Nacional = new Entities.Retenciones.RNacionalEntity { RFCRecep = "XAXX010101000" } },
                Periodo = new Entities.Retenciones.PeriodoEntity { MesIni = 1, MesFin = 12, Ejerc = 2020 },
                Totales = new Entities.Retenciones.TotalesEntity { MontoTotOperacion = 1000m, MontoTotGrav = 1000m, MontTotRet = 100m },
                Complementos = new List<Entities.Retenciones.Complemento.IComplementoEntity>
                {
                    new Entities.Retenciones.Complemento.DividendosEntity { Version = "1.0", DividOUtil = new Entities.Retenciones.Complemento.DividOUtilEntity { CveTipDivOUtil = "01" } }
                }
            };

            CfdEntity cfd = new RetencionHandler().GeneraFacturaEx(Certificado(info), new FoliosEntity { Serie = "R", NextFolio = 7 }, retencion, keyFile, null,
                new ConfiguracionEntity { SellarComprobante = true, CantidadDecimalesEnCFD = 2 });

            Assert.StartsWith("||1.0|7|", cfd.CadenaOriginal);
            Assert.Contains("|14|AAA010101AAA|EMPRESA DE PRUEBA|Nacional|XAXX010101000|1|12|2020|1000.00|1000.00|0.00|100.00|1.0|01|", cfd.CadenaOriginal);
            Assert.True(SealVerifies(csd, cfd.CadenaOriginal, cfd.Sello, new SHA256CryptoServiceProvider()));
            XmlDocument xml = new XmlDocument();
            xml.LoadXml(cfd.CFDXML);
            Assert.Equal(cfd.Sello, xml.DocumentElement.GetAttribute("Sello"));
            Assert.Equal(Number, xml.DocumentElement.GetAttribute("NumCert"));
            Assert.Equal(1, xml.GetElementsByTagName("DividOUtil", RetencionHandler.RetencionesNamespace + "/dividendos").Count);
        }
    }
}
