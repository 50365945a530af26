using System;

namespace ConnectorSATCore.EntityObjects.Interfaces
{
    /// <summary>
    /// A PKCS#12 (.pfx) file with the e.firma certificate and key, kept as folder plus file name,
    /// and its password.
    /// </summary>
    public interface ICertificate
    {
        String Name { get; set; }
        String PathFile { get; set; }
        String FullName { get; }
        String Password { get; set; }
    }
}
