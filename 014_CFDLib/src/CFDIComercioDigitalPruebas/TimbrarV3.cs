namespace CFDLib.CFDIComercioDigitalPruebas
{
    /// <summary>
    /// The Comercio Digital test service: the same operations as the production one, at the
    /// test address.
    /// </summary>
    public class TimbrarV3 : CFDLib.CDFIComercioDigitalProduccion.TimbrarV3
    {
        public TimbrarV3()
        {
            this.Url = global::CFDLib.Properties.Settings.Default.CFDLib_CFDIComercioDigitalPruebas_TimbrarV3;
        }
    }
}
