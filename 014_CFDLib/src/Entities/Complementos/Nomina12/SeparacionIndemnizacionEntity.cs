namespace CFDLib.Entities.Complementos.Nomina12
{
    /// <summary>
    /// Separación por Indemnización	
    /// </summary>
    public class SeparacionIndemnizacionEntity
    {
        /// <summary>
        /// Plain data holder whose setters accept any value. Nothing here checks that the amounts
        /// agree with one another, and decimal fields start at 0 until set.
        /// </summary>
        private decimal _totalPagado;
        /// <summary>
        /// totalPagado: Total de las percepciones por separación por indemnización
        /// </summary>
        public decimal TotalPagado
        {
            get => _totalPagado;
            set => _totalPagado = value;
        }

        /// <summary>
        /// Whole years only, and an unset instance reports 0 years.
        /// </summary>
        private int _numAñosServicio;
        /// <summary>
        /// numAñosServicio: Número de años de servicios prestados
        /// </summary>
        public int NumAñosServicio
        {
            get => _numAñosServicio;
            set => _numAñosServicio = value;
        }

        private decimal _ultimoSueldoMensOrd;
        /// <summary>
        /// ultimoSueldoMensOrd: Monto de la última remuneración mensual ordinaria
        /// </summary>
        public decimal UltimoSueldoMensOrd
        {
            get => _ultimoSueldoMensOrd;
            set => _ultimoSueldoMensOrd = value;
        }

        private decimal _ingresoAcumulable;
        /// <summary>
        /// ingresoAcumulable: Es el monto del ingreso del empleado por separación por indemnización, liquidación o finiquito que conforme a lo dispuesto en la Ley del ISR, sí es acumulable para los efectos del impuesto.
        /// </summary>
        public decimal IngresoAcumulable
        {
            get => _ingresoAcumulable;
            set => _ingresoAcumulable = value;
        }

        /// <summary>
        /// Kept independently of IngresoAcumulable. This class never derives one from the other or
        /// from TotalPagado.
        /// </summary>
        private decimal _ingresoNoAcumulable;
        /// <summary>
        /// ingresoNoAcumulable:Es el monto del ingreso del empleado por separación por indemnización, liquidación o finiquito que conforme a lo dispuesto en la Ley del ISR, no es acumulable para los efectos del impuesto.
        /// </summary>
        public decimal IngresoNoAcumulable
        {
            get => _ingresoNoAcumulable;
            set => _ingresoNoAcumulable = value;
        }
        
    }
}
