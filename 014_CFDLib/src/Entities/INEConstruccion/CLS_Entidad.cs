/*
 * Pairs a ClaveEntidad and an Ambito with a list of CLS_Contabilidad items, forming the middle
 * level between CLS_INEEntity and those items. There is no constructor, so both strings and the
 * list start null and must be assigned before use.
 */
using System.Collections.Generic;

namespace CFDLib.Entities.INEConstruccion
{
    public class CLS_Entidad
    {
        #region Campos Privados
        private string claveEntidad;
        private string ambito;
        private List<CLS_Contabilidad> contabilidad;
        #endregion
        #region Propiedades de la entidad
        public string ClaveEntidad
        {
            get
            {
                return this.claveEntidad;
            }
            set
            {
                this.claveEntidad = value;
            }
        }
        public string Ambito
        {
            get
            {
                return this.ambito;
            }
            set
            {
                this.ambito = value;
            }
        }

        public List<CLS_Contabilidad> Contabilidad
        {
            get { return this.contabilidad; }
            set { this.contabilidad = value; }
        }
        #endregion
    }
}
