/*
 * Analysis levels with Spanish display text in Description attributes. Implicit values run from 0
 * (None) to 3 (Automatic).
 */
using System.ComponentModel;

namespace SATProcessCore.EntityObjects.Enums
{
    /// <summary>
    /// Enum to define the AnalysisType
    /// </summary>
    public enum AnalysisType
    {
        [Description("Ninguno")]
        None,
        [Description("Estándar")]
        Standard,
        [Description("Avanzado")]
        Advanced,
        [Description("Automático")]
        Automatic
    }
}
