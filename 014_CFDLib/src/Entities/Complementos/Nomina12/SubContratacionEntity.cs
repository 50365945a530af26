namespace CFDLib.Entities.Complementos.Nomina12
{
    /// <summary>
    /// SubContratación	En caso de que la información contenida en el nodo "Receptor" corresponda al contratante o persona que proporcionó los servicios de subcontratación
    /// </summary>
    public class SubContratacionEntity
    {
        /// <summary>
        /// Stored as given, with no format or length check, and null until set.
        /// </summary>
        private string _rfcLabora;
        /// <summary>
        /// rfcLabora: R.F.C. de la persona física o moral que aportó al trabajador en la subcontratación
        /// </summary>
        public string RfcLabora
        {
            get => _rfcLabora;
            set => _rfcLabora = value;
        }

        /// <summary>
        /// No range is enforced, and the scale (fraction or percent) is not fixed here. An unset
        /// value reads as 0.
        /// </summary>
        private decimal _porcentajeTiempo;
        /// <summary>
        /// porcentajeTiempo: Porcentaje del tiempo en que el trabajador prestó o desarrolló sus actividades laborales, con respecto del tiempo total en que realizó actividades, para el contratante o persona que proporcionó los servicios de subcontratación.
        /// </summary>
        public decimal PorcentajeTiempo
        {
            get => _porcentajeTiempo;
            set => _porcentajeTiempo = value;
        }

    }
}
