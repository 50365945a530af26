namespace CFDLib.EduSAT
{
    /// <summary>Names the SAT's CFDI schemas give, as the addenda's merge reads them.</summary>
    public static class SatConstantes
    {
        /// <summary>The place of issue's attribute (the issuing postal code) since CFDI 3.2.</summary>
        public const string CpEstacionLugarExpedicion_Version32 = ToolsCFD.LugarExpedicion;
    }
}
