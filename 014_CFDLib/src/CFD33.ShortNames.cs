namespace CFDLib
{
    public partial class CFD33
    {
        // The stamping's folio registry calls reach this member under its short name.

        /// <summary>The folio registry client (servicio).</summary>
        private FacturakCFDIService.Service ap
        {
            get { return this.servicio; }
            set { this.servicio = value; }
        }
    }
}
