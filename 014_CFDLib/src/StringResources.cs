namespace CFDLib.Entities.Retenciones.Complemento
{
    /// <summary>
    /// Stands in for the class that hands out hidden strings under this name. It gives back the
    /// number it is asked for, as text, and nothing else.
    /// </summary>
    internal static class StringResources
    {
        public static string Decode(int n)
        {
            return n.ToString();
        }
    }
}
