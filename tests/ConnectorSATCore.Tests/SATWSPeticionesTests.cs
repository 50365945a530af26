using System;
using System.Collections.Generic;
using System.IO;
using ConnectorSATCore.BusinessLayer;
using ConnectorSATCore.EntityObjects;
using ConnectorSATCore.EntityObjects.Interfaces;
using ConnectorSATCore.Requester;
using Xunit;
using Enumeradores = ConnectorSATCore.EntityObjects.Enumeradores;

namespace ConnectorSATCore.Tests
{
    public class SATWSPeticionesTests : IDisposable
    {
        private readonly string _folder = Path.Combine(Path.GetTempPath(), "satws-" + Guid.NewGuid().ToString("N"));
        private readonly FakeSatService _sat = new FakeSatService();
        private readonly CLS_SATWS_Peticiones _client;
        private readonly List<string> _errors = new List<string>();

        private class Solicitud : ISolicitud
        {
            public DateTime FechaSolicitud { get; set; }
            public DateTime FechaInicial { get; set; }
            public DateTime FechaFinal { get; set; }
            public string RFCSolicitante { get; set; }
            public string RFCEmisor { get; set; }
            public string RFCReceptor { get; set; }
            public string TipoSolicitud { get; set; }
            public string IdSolicitud { get; set; }
            public string CodEstatus { get; set; }
            public string Mensaje { get; set; }
        }

        public SATWSPeticionesTests()
        {
            Directory.CreateDirectory(_folder);
            var (cer, key) = TestFiel.Create();
            var pfx = new CLS_FIEL_Info { DataCer = cer, DataKey = key, Password = TestFiel.Password, RFC = TestFiel.Rfc }.GetPfx();
            string pfxPath = Path.Combine(_folder, "fiel.pfx");
            File.WriteAllBytes(pfxPath, pfx.DataPfx);
            _client = new CLS_SATWS_Peticiones(pfxPath, TestFiel.Password, _sat.WriteConfig(_folder));
            _client.OnRequestError += (sender, message) => _errors.Add(message);
        }

        private static Solicitud NewSolicitud() => new Solicitud
        {
            FechaInicial = new DateTime(2024, 1, 1),
            FechaFinal = new DateTime(2024, 1, 31, 23, 59, 59),
            RFCSolicitante = TestFiel.Rfc,
            RFCEmisor = TestFiel.Rfc
        };

        [Fact]
        public void SendVerifyAndDownload_RunsARequestThroughTheService()
        {
            var solicitud = NewSolicitud();

            string message = _client.SendRequestWSSAT(solicitud, TipoDescargaMasivaTerceros.CFDI, Enumeradores.Estado_Comprobante.Vigente, Enumeradores.Complemento.Ninguno);

            Assert.Empty(_sat.Errors);
            Assert.Equal(string.Empty, message);
            Assert.Equal("4e80345d-917f-40bb-a98f-4a73939343c5", solicitud.IdSolicitud);
            Assert.Equal("5000", solicitud.CodEstatus);
            var sent = _sat.Requests["SolicitaDescarga"];
            Assert.Equal("2024-01-01T00:00:00", sent.GetAttribute("FechaInicial"));
            Assert.Equal("2024-01-31T23:59:59", sent.GetAttribute("FechaFinal"));
            Assert.Equal("CFDI", sent.GetAttribute("TipoSolicitud"));
            Assert.Equal("Vigente", sent.GetAttribute("EstadoComprobante"));
            Assert.False(sent.HasAttribute("Complemento"));

            IVerificacion verificacion = _client.VerifyRequestWSSATNew(solicitud, TipoDescargaMasivaTerceros.CFDI, Enumeradores.Estado_Comprobante.Todos, Enumeradores.Complemento.Ninguno);

            Assert.Empty(_sat.Errors);
            Assert.Equal(solicitud.IdSolicitud, _sat.Requests["VerificaSolicitudDescarga"].GetAttribute("IdSolicitud"));
            Assert.Equal(12, verificacion.NumeroCFDIs);
            Assert.Equal("3", verificacion.EstadoSolicitud);
            Assert.Equal(2, verificacion.Paquetes.Count);

            string errMsg = string.Empty;
            IDescarga descarga = _client.DownloadFromSWSATOneByOne(solicitud, _folder, ref errMsg, verificacion.Paquetes[1]);

            Assert.Empty(_sat.Errors);
            Assert.Equal(string.Empty, errMsg);
            Assert.Equal("4E80345D-917F-40BB-A98F-4A73939343C5_02", _sat.Requests["Descargar"].GetAttribute("IdPaquete"));
            Assert.Equal("5000", descarga.CodEstatus);
            Assert.Equal(_sat.Package, File.ReadAllBytes(descarga.RutaZip));
            Assert.Empty(_errors);
        }

        [Fact]
        public void SendRequestWSSAT_AFaultIsReturnedAndReportedAndLeavesTheRequestUnsent()
        {
            _sat.FailSolicitud = true;
            var solicitud = NewSolicitud();

            string message = _client.SendRequestWSSAT(solicitud, TipoDescargaMasivaTerceros.Metadata);

            Assert.Equal("Certificado revocado o caduco", message);
            Assert.Null(solicitud.IdSolicitud);
            Assert.Single(_errors);
        }

        [Fact]
        public void SendRequestWSSATNew_WithAFolioAsksForThatCfdiAlone()
        {
            var solicitud = NewSolicitud();

            _client.SendRequestWSSATNew(solicitud, TipoDescargaMasivaTerceros.CFDI, CLS_SATWS_Peticiones.Estado_Comprobante.Vigente, CLS_SATWS_Peticiones.Complemento.Nomina12, "A1B2C3D4-0000-0000-0000-000000000001");

            var sent = _sat.Requests["SolicitaDescarga"];
            Assert.Equal("A1B2C3D4-0000-0000-0000-000000000001", sent.GetAttribute("Folio"));
            Assert.False(sent.HasAttribute("FechaInicial"));
            Assert.Equal(TestFiel.Rfc, sent.GetAttribute("RfcSolicitante"));
        }

        [Fact]
        public void Download_APackageWithoutContentIsAnErrorOrNothing()
        {
            _sat.Package = null;
            var solicitud = NewSolicitud();
            solicitud.IdSolicitud = "4e80345d-917f-40bb-a98f-4a73939343c5";
            var paquete = new EntityObjects.SATWSProcess.CLS_PaqueteInfo { IdPaquete = "4E80345D-917F-40BB-A98F-4A73939343C5_01" };

            string errMsg = string.Empty;
            IDescarga descarga = _client.DownloadFromSWSATOneByOne(solicitud, _folder, ref errMsg, paquete);
            Assert.Equal("5007 - No existe el paquete solicitado", errMsg);
            Assert.Null(descarga.RutaZip);

            errMsg = string.Empty;
            Assert.Null(_client.DownloadFromSWSATOneByOneNew(solicitud, _folder, ref errMsg, paquete));
            Assert.Equal(string.Empty, errMsg);
        }

        public void Dispose()
        {
            _sat.Dispose();
            try { Directory.Delete(_folder, true); } catch { }
        }
    }
}
