// Stand-in for the Scisa eFact SDK's Scisa.eFact.Cryptography.Signer, written from this project's callers.
// The SDK signs only for a series that its licence grants, and the stand-in grants none (LicenseValidator):
// no CFD is made, which the callers report as "No se pudo generar [CFD]".
using Scisa.eFact.BusinessObjects;

namespace Scisa.eFact.Cryptography
{
    public static class Signer
    {
        public static CFD Sign(Certificate certificate, Folios folios, Comprobante comprobante) { return null; }
    }
}
