/*
 * CLS_Destinatario holds a recipient's tax and identity strings plus a CLS_Domicilio address;
 * every member starts null, so Domicilio needs a null check before its fields are read.
 */
namespace CFDLib.Entities.ComercioExteriorConstruccion
{
    public class CLS_Destinatario
    {
        private string strNumRegIdTrib;
        private string strRfc;
        private string strCurp;
        private string strNombre;
        private CLS_Domicilio clsDomicilio;
        public string NumRegIdTrib { get => strNumRegIdTrib; set => strNumRegIdTrib = value; }
        public string Rfc { get => strRfc; set => strRfc = value; }
        public string Curp { get => strCurp; set => strCurp = value; }
        public string Nombre { get => strNombre; set => strNombre = value; }
        public CLS_Domicilio Domicilio { get => clsDomicilio; set => clsDomicilio = value; }
    }
}
