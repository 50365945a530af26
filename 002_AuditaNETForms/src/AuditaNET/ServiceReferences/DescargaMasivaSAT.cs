using System;
using System.IO;
using System.ServiceModel;
using System.Xml.Serialization;

// The clients of the SAT's bulk download services ("descarga masiva": authentication, request, verification, package
// download), as the program's service references name them, written from CLS_SATWSProcess, their only caller. Each
// reference has its own copy of the XML signature types; here the copies are the Requester's, under each namespace.
// The services are the SAT's (https://*.clouda.sat.gob.mx), which can't be reached from here.

namespace AuditaNET.Requester
{
    [XmlType(Namespace = "http://www.w3.org/2000/09/xmldsig#")]
    public class SignatureType
    {
        public SignedInfoType SignedInfo { get; set; }
        public byte[] SignatureValue { get; set; }
        public KeyInfoType KeyInfo { get; set; }
    }
    public class SignedInfoType
    {
        public CanonicalizationMethodType CanonicalizationMethod { get; set; }
        public SignatureMethodType SignatureMethod { get; set; }
        public ReferenceType Reference { get; set; }
    }
    public class CanonicalizationMethodType { [XmlAttribute] public string Algorithm { get; set; } }
    public class SignatureMethodType { [XmlAttribute] public string Algorithm { get; set; } }
    public class DigestMethodType { [XmlAttribute] public string Algorithm { get; set; } }
    public class ReferenceType
    {
        public DigestMethodType DigestMethod { get; set; }
        public byte[] DigestValue { get; set; }
        [XmlAttribute] public string URI { get; set; } = "";
    }
    public class KeyInfoType { public X509DataType X509Data { get; set; } }
    public class X509DataType
    {
        public X509IssuerSerialType X509IssuerSerial { get; set; }
        public byte[] X509Certificate { get; set; }
    }
    public class X509IssuerSerialType
    {
        public string X509IssuerName { get; set; }
        public string X509SerialNumber { get; set; }
    }

    [XmlType(Namespace = "http://DescargaMasivaTerceros.sat.gob.mx")]
    public class SolicitudDescargaMasivaTercero
    {
        [XmlElement(Namespace = "http://www.w3.org/2000/09/xmldsig#")] public SignatureType Signature { get; set; }
        [XmlAttribute] public string RfcSolicitante { get; set; }
        [XmlAttribute] public string RfcEmisor { get; set; }
        [XmlAttribute] public string RfcReceptor { get; set; }
        [XmlAttribute] public DateTime FechaInicial { get; set; }
        [XmlAttribute] public DateTime FechaFinal { get; set; }
        [XmlAttribute] public TipoDescargaMasivaTerceros TipoSolicitud { get; set; }
    }
    [XmlType(Namespace = "http://DescargaMasivaTerceros.sat.gob.mx")]
    public class RespuestaSolicitudDescMasTercero
    {
        [XmlAttribute] public string IdSolicitud { get; set; }
        [XmlAttribute] public string CodEstatus { get; set; }
        [XmlAttribute] public string Mensaje { get; set; }
    }
    [ServiceContract(Namespace = "http://DescargaMasivaTerceros.sat.gob.mx", ConfigurationName = "ISolicitaDescargaService"), XmlSerializerFormat]
    public interface ISolicitaDescargaService
    {
        [OperationContract(Action = "http://DescargaMasivaTerceros.sat.gob.mx/ISolicitaDescargaService/SolicitaDescarga")]
        RespuestaSolicitudDescMasTercero SolicitaDescarga(SolicitudDescargaMasivaTercero solicitud);
    }
    public class SolicitaDescargaServiceClient : ClientBase<ISolicitaDescargaService>
    {
        public SolicitaDescargaServiceClient()
            : base(new BasicHttpsBinding(), new EndpointAddress("https://cfdidescargamasivasolicitud.clouda.sat.gob.mx/SolicitaDescargaService.svc")) { }
        public RespuestaSolicitudDescMasTercero SolicitaDescarga(SolicitudDescargaMasivaTercero solicitud) { return Channel.SolicitaDescarga(solicitud); }
    }
}

namespace AuditaNET.Authenticator
{
    [ServiceContract(Namespace = "http://DescargaMasivaTerceros.gob.mx", ConfigurationName = "IAutenticacion"), XmlSerializerFormat]
    public interface IAutenticacion
    {
        [OperationContract(Action = "http://DescargaMasivaTerceros.gob.mx/IAutenticacion/Autentica")]
        string Autentica();
    }
    /// <summary>The SAT's authentication: signed with the client certificate, it answers the token the other services take.</summary>
    public class AutenticacionClient : ClientBase<IAutenticacion>
    {
        public AutenticacionClient()
            : base(new BasicHttpsBinding { Security = { Transport = { ClientCredentialType = HttpClientCredentialType.Certificate } } },
                   new EndpointAddress("https://cfdidescargamasivasolicitud.clouda.sat.gob.mx/Autenticacion/Autenticacion.svc")) { }
        public string Autentica() { return Channel.Autentica(); }
    }
}

namespace AuditaNET.SolicitaDescargaService
{
    [XmlType(Namespace = "http://DescargaMasivaTerceros.sat.gob.mx")]
    public enum TipoDescargaMasivaTerceros { Metadata, CFDI }
    [XmlType(Namespace = "http://DescargaMasivaTerceros.sat.gob.mx")]
    public class SolicitudDescargaMasivaTercero
    {
        [XmlElement(Namespace = "http://www.w3.org/2000/09/xmldsig#")] public SignatureType Signature { get; set; }
        [XmlArrayItem("RfcReceptor")] public string[] RfcReceptores { get; set; }
        [XmlAttribute] public string RfcSolicitante { get; set; }
        [XmlAttribute] public string RfcEmisor { get; set; }
        [XmlAttribute] public DateTime FechaInicial { get; set; }
        [XmlIgnore] public bool FechaInicialSpecified { get; set; }
        [XmlAttribute] public DateTime FechaFinal { get; set; }
        [XmlIgnore] public bool FechaFinalSpecified { get; set; }
        [XmlAttribute] public TipoDescargaMasivaTerceros TipoSolicitud { get; set; }
    }
    [XmlType(Namespace = "http://DescargaMasivaTerceros.sat.gob.mx")]
    public class RespuestaSolicitudDescMasTercero : AuditaNET.Requester.RespuestaSolicitudDescMasTercero { }
}

namespace AuditaNET.Verifier
{
    [XmlType(Namespace = "http://DescargaMasivaTerceros.sat.gob.mx")]
    public class VerificaSolicitudDescargaMasivaTercero
    {
        [XmlElement(Namespace = "http://www.w3.org/2000/09/xmldsig#")] public AuditaNET.Requester.SignatureType Signature { get; set; }
        [XmlAttribute] public string IdSolicitud { get; set; }
        [XmlAttribute] public string RfcSolicitante { get; set; }
    }
    [XmlType(Namespace = "http://DescargaMasivaTerceros.sat.gob.mx")]
    public class RespuestaVerificaSolicitudDescMasTercero
    {
        [XmlElement("IdsPaquetes")] public string[] IdsPaquetes { get; set; }
        [XmlAttribute] public string CodEstatus { get; set; }
        [XmlAttribute] public int EstadoSolicitud { get; set; }
        [XmlAttribute] public string CodigoEstadoSolicitud { get; set; }
        [XmlAttribute] public int NumeroCFDIs { get; set; }
        [XmlAttribute] public string Mensaje { get; set; }
    }
    [ServiceContract(Namespace = "http://DescargaMasivaTerceros.sat.gob.mx", ConfigurationName = "IVerificaSolicitudDescargaService"), XmlSerializerFormat]
    public interface IVerificaSolicitudDescargaService
    {
        [OperationContract(Action = "http://DescargaMasivaTerceros.sat.gob.mx/IVerificaSolicitudDescargaService/VerificaSolicitudDescarga")]
        RespuestaVerificaSolicitudDescMasTercero VerificaSolicitudDescarga(VerificaSolicitudDescargaMasivaTercero solicitud);
    }
    public class VerificaSolicitudDescargaServiceClient : ClientBase<IVerificaSolicitudDescargaService>
    {
        public VerificaSolicitudDescargaServiceClient()
            : base(new BasicHttpsBinding(), new EndpointAddress("https://cfdidescargamasivasolicitud.clouda.sat.gob.mx/VerificaSolicitudDescargaService.svc")) { }
        public RespuestaVerificaSolicitudDescMasTercero VerificaSolicitudDescarga(VerificaSolicitudDescargaMasivaTercero solicitud) { return Channel.VerificaSolicitudDescarga(solicitud); }
    }
}

namespace AuditaNET.VerificaSolicitudDescargaService
{
    public class VerificaSolicitudDescargaMasivaTercero : AuditaNET.Verifier.VerificaSolicitudDescargaMasivaTercero { }
    public class RespuestaVerificaSolicitudDescMasTercero : AuditaNET.Verifier.RespuestaVerificaSolicitudDescMasTercero { }
    [ServiceContract(Namespace = "http://DescargaMasivaTerceros.sat.gob.mx", ConfigurationName = "VerificaSolicitudDescargaService.IVerificaSolicitudDescargaService"), XmlSerializerFormat]
    public interface IVerificaSolicitudDescargaService
    {
        [OperationContract(Action = "http://DescargaMasivaTerceros.sat.gob.mx/IVerificaSolicitudDescargaService/VerificaSolicitudDescarga")]
        RespuestaVerificaSolicitudDescMasTercero VerificaSolicitudDescarga(VerificaSolicitudDescargaMasivaTercero solicitud);
    }
    public class VerificaSolicitudDescargaServiceClient : ClientBase<IVerificaSolicitudDescargaService>
    {
        public VerificaSolicitudDescargaServiceClient()
            : base(new BasicHttpsBinding(), new EndpointAddress("https://cfdidescargamasivasolicitud.clouda.sat.gob.mx/VerificaSolicitudDescargaService.svc")) { }
        public RespuestaVerificaSolicitudDescMasTercero VerificaSolicitudDescarga(VerificaSolicitudDescargaMasivaTercero solicitud) { return Channel.VerificaSolicitudDescarga(solicitud); }
    }
}

namespace AuditaNET.Downloader
{
    [XmlType(Namespace = "http://DescargaMasivaTerceros.sat.gob.mx")]
    public class PeticionDescargaMasivaTerceros
    {
        [XmlElement(Namespace = "http://www.w3.org/2000/09/xmldsig#")] public AuditaNET.Requester.SignatureType Signature { get; set; }
        [XmlAttribute] public string IdPaquete { get; set; }
        [XmlAttribute] public string RfcSolicitante { get; set; }
    }
    [XmlType(Namespace = "http://DescargaMasivaTerceros.sat.gob.mx")]
    public class RespuestaDescargaMasivaTerceros
    {
        [XmlAttribute] public string CodEstatus { get; set; }
        [XmlAttribute] public string Mensaje { get; set; }
    }
    [MessageContract(WrapperName = "RespuestaDescargaMasivaTercerosSalida", WrapperNamespace = "http://DescargaMasivaTerceros.sat.gob.mx", IsWrapped = true)]
    public class RespuestaDescargaMasivaTercerosSalida
    {
        [MessageHeader(Namespace = "http://DescargaMasivaTerceros.sat.gob.mx")] public RespuestaDescargaMasivaTerceros respuesta;
        [MessageBodyMember(Namespace = "http://DescargaMasivaTerceros.sat.gob.mx")] public string Paquete;
    }
    [MessageContract(WrapperName = "PeticionDescargaMasivaTercerosEntrada", WrapperNamespace = "http://DescargaMasivaTerceros.sat.gob.mx", IsWrapped = true)]
    public class PeticionDescargaMasivaTercerosEntrada
    {
        [MessageBodyMember(Namespace = "http://DescargaMasivaTerceros.sat.gob.mx")] public PeticionDescargaMasivaTerceros peticionDescarga;
    }
    [ServiceContract(Namespace = "http://DescargaMasivaTerceros.sat.gob.mx", ConfigurationName = "IDescargaMasivaTercerosService"), XmlSerializerFormat]
    public interface IDescargaMasivaTercerosService
    {
        [OperationContract(Action = "http://DescargaMasivaTerceros.sat.gob.mx/IDescargaMasivaTercerosService/Descargar")]
        RespuestaDescargaMasivaTercerosSalida Descargar(PeticionDescargaMasivaTercerosEntrada peticion);
    }
    /// <summary>The package download: the answer's status comes in a header, the package (a zip) in base64 in the body.</summary>
    public class DescargaMasivaTercerosServiceClient : ClientBase<IDescargaMasivaTercerosService>
    {
        public DescargaMasivaTercerosServiceClient()
            : base(new BasicHttpsBinding { MaxReceivedMessageSize = int.MaxValue }, new EndpointAddress("https://cfdidescargamasiva.clouda.sat.gob.mx/DescargaMasivaService.svc")) { }
        public RespuestaDescargaMasivaTerceros Descargar(PeticionDescargaMasivaTerceros peticionDescarga, out Stream Paquete)
        {
            RespuestaDescargaMasivaTercerosSalida salida = Channel.Descargar(new PeticionDescargaMasivaTercerosEntrada { peticionDescarga = peticionDescarga });
            Paquete = string.IsNullOrEmpty(salida.Paquete) ? null : new MemoryStream(Convert.FromBase64String(salida.Paquete));
            return salida.respuesta;
        }
    }
}

namespace AuditaNET.SolicitaDescargaService
{
    public class SignatureType : AuditaNET.Requester.SignatureType { }
    public class SignedInfoType : AuditaNET.Requester.SignedInfoType { }
    public class CanonicalizationMethodType : AuditaNET.Requester.CanonicalizationMethodType { }
    public class SignatureMethodType : AuditaNET.Requester.SignatureMethodType { }
    public class ReferenceType : AuditaNET.Requester.ReferenceType { }
    public class DigestMethodType : AuditaNET.Requester.DigestMethodType { }
    public class KeyInfoType : AuditaNET.Requester.KeyInfoType { }
    public class X509DataType : AuditaNET.Requester.X509DataType { }
    public class X509IssuerSerialType : AuditaNET.Requester.X509IssuerSerialType { }
}

namespace AuditaNET.Verifier
{
    public class SignatureType : AuditaNET.Requester.SignatureType { }
    public class SignedInfoType : AuditaNET.Requester.SignedInfoType { }
    public class CanonicalizationMethodType : AuditaNET.Requester.CanonicalizationMethodType { }
    public class SignatureMethodType : AuditaNET.Requester.SignatureMethodType { }
    public class ReferenceType : AuditaNET.Requester.ReferenceType { }
    public class DigestMethodType : AuditaNET.Requester.DigestMethodType { }
    public class KeyInfoType : AuditaNET.Requester.KeyInfoType { }
    public class X509DataType : AuditaNET.Requester.X509DataType { }
    public class X509IssuerSerialType : AuditaNET.Requester.X509IssuerSerialType { }
}

namespace AuditaNET.Downloader
{
    public class SignatureType : AuditaNET.Requester.SignatureType { }
    public class SignedInfoType : AuditaNET.Requester.SignedInfoType { }
    public class CanonicalizationMethodType : AuditaNET.Requester.CanonicalizationMethodType { }
    public class SignatureMethodType : AuditaNET.Requester.SignatureMethodType { }
    public class ReferenceType : AuditaNET.Requester.ReferenceType { }
    public class DigestMethodType : AuditaNET.Requester.DigestMethodType { }
    public class KeyInfoType : AuditaNET.Requester.KeyInfoType { }
    public class X509DataType : AuditaNET.Requester.X509DataType { }
    public class X509IssuerSerialType : AuditaNET.Requester.X509IssuerSerialType { }
}

namespace AuditaNET.VerificaSolicitudDescargaService
{
    public class SignatureType : AuditaNET.Requester.SignatureType { }
    public class SignedInfoType : AuditaNET.Requester.SignedInfoType { }
    public class CanonicalizationMethodType : AuditaNET.Requester.CanonicalizationMethodType { }
    public class SignatureMethodType : AuditaNET.Requester.SignatureMethodType { }
    public class ReferenceType : AuditaNET.Requester.ReferenceType { }
    public class DigestMethodType : AuditaNET.Requester.DigestMethodType { }
    public class KeyInfoType : AuditaNET.Requester.KeyInfoType { }
    public class X509DataType : AuditaNET.Requester.X509DataType { }
    public class X509IssuerSerialType : AuditaNET.Requester.X509IssuerSerialType { }
}
