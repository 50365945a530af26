/*
 * Carries a single integer, IdContabilidad. There is no constructor, so it defaults to zero.
 */
namespace CFDLib.Entities.INEConstruccion
{
    public class CLS_Contabilidad
    {
        private int _idContabilidad;
        public int IdContabilidad
        {
            get
            {
                return this._idContabilidad;
            }

            set
            {
                this._idContabilidad = value;
            }
        }


    }
}
