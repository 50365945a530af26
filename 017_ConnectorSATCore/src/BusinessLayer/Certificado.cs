/*
 * Holds a PFX file path and a password as two settable properties.
 */
using System;

namespace ConnectorSATCore.BusinessLayer
{
    public class Certificado
    {
        public String FullNamePFX { get; set; }
        public String PasswordPfx { get; set; }

        public Certificado()
        {
        }
    }
}
