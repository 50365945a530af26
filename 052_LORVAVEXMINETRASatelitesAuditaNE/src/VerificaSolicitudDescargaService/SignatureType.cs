namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.VerificaSolicitudDescargaService
{
    /// <summary>
    /// The XML signature (http://www.w3.org/2000/09/xmldsig#) that a verification request carries
    /// (VerificaSolicitudDescargaMasivaTercero.Signature); the service reference generates one such
    /// class per service namespace.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace = "http://www.w3.org/2000/09/xmldsig#")]
    public partial class SignatureType
    {
    }
}
