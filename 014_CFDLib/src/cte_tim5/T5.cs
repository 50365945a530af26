using System;
using System.Text;

namespace cte_tim5
{
    /// <summary>
    /// Written from this library's callers for the Comercio Digital stamping client "cte_tim5",
    /// which is not in the repository. It stamps through lib_rest2.H, the Comercio Digital REST
    /// client of this library: the host follows the environment, the user and password are the
    /// instance's (CFDLib setting CFDLib_cte_tim5_T5_Usuario / _Password).
    /// </summary>
    public class T5
    {
        public string Thost;
        public string Tusr;
        public string Tpass;

        public T5(bool enProduccion)
        {
            this.Thost = enProduccion ? lib_rest2.H.hostProd : lib_rest2.H.hostTest;
            this.Tusr = global::CFDLib.Properties.Settings.Default.CFDLib_cte_tim5_T5_Usuario;
            this.Tpass = global::CFDLib.Properties.Settings.Default.CFDLib_cte_tim5_T5_Password;
        }

        /// <summary>
        /// Stamps a CFDI. On success Mensaje is empty and XmlFileCD holds the stamped CFDI;
        /// otherwise Resultado is not 0 and Mensaje tells why.
        /// </summary>
        public void timbrarV5(string host, string usuario, string password, string parametro, string xml, string adicional,
            out int Resultado, out string Mensaje, out string XmlFileCD, out string Cbb, out int CbbFileType, out string CfdFileName,
            out DateTime Procesado, out string strCadena, out string strNoCertificadoSAT, out string strSello)
        {
            string timbre;
            string uuid;
            int saldo;
            Cbb = string.Empty;
            CbbFileType = 0;
            lib_rest2.H.host = host;
            Mensaje = lib_rest2.H.ws_rest(usuario, password, xml, out timbre, out strCadena, out saldo, out XmlFileCD,
                out uuid, out Procesado, out strSello, out strNoCertificadoSAT);
            Resultado = Mensaje == string.Empty ? 0 : 1;
            CfdFileName = uuid;
        }

        /// <summary>The same stamping for a CFDI given as bytes.</summary>
        public static void timbrarV5Xml(string host, string usuario, string password, string parametro, byte[] xml, string adicional, string opciones,
            out int Resultado, out string Mensaje, out string XmlFileCD, out string CfdFileName, out int CbbFileType, out string QrCode)
        {
            string cbb;
            DateTime procesado;
            string cadena;
            string noCertificadoSAT;
            string sello;
            string text = Encoding.UTF8.GetString(xml);
            string preamble = Encoding.UTF8.GetString(Encoding.UTF8.GetPreamble());
            if (text.StartsWith(preamble))
            {
                text = text.Substring(preamble.Length);
            }
            new T5(host == lib_rest2.H.hostProd).timbrarV5(host, usuario, password, parametro, text, adicional,
                out Resultado, out Mensaje, out XmlFileCD, out cbb, out CbbFileType, out CfdFileName,
                out procesado, out cadena, out noCertificadoSAT, out sello);
            QrCode = cbb;
        }
    }
}
