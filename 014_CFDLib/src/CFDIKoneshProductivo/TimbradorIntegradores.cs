namespace CFDLib.CFDIKoneshProductivo
{
    /// <summary>Konesh stamping service for integrators, at the production address.</summary>
    public class TimbradorIntegradores : CFDLib.CFDIKonesh.TimbradorIntegradores
    {
        public TimbradorIntegradores()
        {
            this.Url = global::CFDLib.Properties.Settings.Default.CFDLib_CFDIKoneshProductivo_TimbradorIntegradores;
        }
    }
}
