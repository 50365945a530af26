// Stand-in for the Scisa eFact SDK's Scisa.eFact.Cryptography.LicenseValidator, written from this project's callers.
// The SDK licenses each folio series by its key (Folios.SerialKey); the stand-in grants no licence: every
// series is refused.
using Scisa.eFact.BusinessObjects;

namespace Scisa.eFact.Cryptography
{
    public static class LicenseValidator
    {
        public static bool IsValid(Folios folios) { return false; }
    }
}
