/*
 * CLS_Emisor holds only a Curp string and a CLS_Domicilio, both null until assigned.
 */
namespace CFDLib.Entities.ComercioExteriorConstruccion
{
    public class CLS_Emisor
    {
        private string strCurp;
        private CLS_Domicilio clsDomicilio;
        public string Curp { get => strCurp; set => strCurp = value; }
        public CLS_Domicilio Domicilio { get => clsDomicilio; set => clsDomicilio = value; }

    }
}
