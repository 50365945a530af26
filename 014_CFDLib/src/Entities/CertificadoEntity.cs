using System;

namespace CFDLib.Entities
{
    /// <summary>
    /// The CSD certificate an invoice is sealed with: its number, its Base64 data, its validity
    /// and the length of its private key.
    /// </summary>
    public class CertificadoEntity
    {
        public CertificadoEntity()
        {
            this.PrivateKeyLength = 1024;
        }

        public string SerialNumber { get; set; }
        public DateTime ValidFrom { get; set; }
        public DateTime ValidTo { get; set; }
        public string Data { get; set; }
        public bool Active { get; set; }
        public int PrivateKeyLength { get; set; }
    }
}
