/*
 * Receptor is a plain record of five string properties, each passing straight through to its
 * private field; with no constructor, every value stays null until set, and nothing checks format
 * or length.
 */
namespace CFDLib.Entities.Cfd33
{
    public class Receptor
    {
        private string strRfc;
        private string strNombre;
        private string strResidenciaFiscal;
        private string strNumRegIdTrib;
        private string strUsoCFDI;

        public string Rfc { get => strRfc; set => strRfc = value; }
        public string Nombre { get => strNombre; set => strNombre = value; }
        public string ResidenciaFiscal { get => strResidenciaFiscal; set => strResidenciaFiscal = value; }
        public string NumRegIdTrib { get => strNumRegIdTrib; set => strNumRegIdTrib = value; }
        public string UsoCFDI { get => strUsoCFDI; set => strUsoCFDI = value; }
    }
}
