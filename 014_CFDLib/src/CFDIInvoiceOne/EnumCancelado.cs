namespace CFDLib.CFDIInvoiceOne
{
    /// <summary>Whether the service cancelled a CFDI of a cancellation request.</summary>
    [System.Xml.Serialization.XmlTypeAttribute(Namespace = "http://tempuri.org/")]
    public enum EnumCancelado
    {
        Cancelado,
        NoCancelado
    }
}
