namespace CFDLib.Entities.Complementos.Nomina12
{
    /// <summary>
    /// SubsidioAlEmpleo	Informa sobre el subsidio al empleo pagado por el empleador
    /// </summary>
    public class SubsidioAlEmpleoEntity
    {
        /// <summary>
        /// Defaults to 0, so an instance created without setting it reports no subsidy.
        /// </summary>
        private decimal _subsidioCausado;
        /// <summary>
        /// subsidioCausado: Subsidio al empleo pagado por el empleador
        /// </summary>
        public decimal SubsidioCausado
        {
            get => _subsidioCausado;
            set => _subsidioCausado = value;
        }
    }
}
