using System;
using System.Xml.Serialization;

namespace CFDLib.CFDISolucionFactibleCancelarRetencionTest
{
    /// <summary>An optional property sent along with a cancellation request.</summary>
    [Serializable]
    [XmlType(Namespace = "http://ws.cfdi.solucionfactible.com/xsd")]
    public class KeyValue
    {
        [XmlElement(IsNullable = true)]
        public string key { get; set; }

        [XmlElement(IsNullable = true)]
        public string value { get; set; }
    }

    /// <summary>The answer to an asynchronous cancellation request.</summary>
    [Serializable]
    [XmlType(Namespace = "http://ws.cfdi.solucionfactible.com/xsd")]
    public class CancelacionAsincronoResponse
    {
        [XmlElement(IsNullable = true)]
        public string mensaje { get; set; }

        public int status { get; set; }

        [XmlElement(IsNullable = true)]
        public string transactionId { get; set; }
    }
}
