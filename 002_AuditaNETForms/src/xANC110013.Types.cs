/*
 * Declares two nested types for this partial form class, a two-value enum and a struct pairing a
 * string with a bool flag.
 */
#pragma warning disable IDE0044

using LORVAVEX.MINETRA.WinForms;

namespace AuditaNET.Forms
{
    public partial class xANC110013 : eBookGeneralRibbonForm
    {
        public enum SatelliteType
        {
            Guardata,
            AuditaNET
        }

        public struct OrigenStruct
        {
            public string Nombre;
            /// <summary>
            /// Struct copies carry their own flag, so setting it on a copy leaves the original
            /// unchanged.
            /// </summary>
            public bool Consultado;
        }
    }
}
