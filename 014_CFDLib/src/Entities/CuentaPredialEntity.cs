/*
 * Wraps a single text value, CuentaPredial, which starts as string.Empty and is read and written
 * with no validation.
 */
namespace CFDLib.Entities
{
    public class CuentaPredialEntity
    {
        public CuentaPredialEntity()
        {
            this.cuentaPredial = string.Empty;
        }
        #region Propiedades de la entidad
        public string CuentaPredial
        {
            get { return this.cuentaPredial; }
            set { this.cuentaPredial = value; }
        }
        #endregion

        #region Campos privados
        private string cuentaPredial;
        #endregion
    }
}
