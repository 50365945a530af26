namespace lib_q
{
    /// <summary>Conversions used by the Comercio Digital clients.</summary>
    public static class Q
    {
        /// <summary>The number a text holds, or -1 when it holds none.</summary>
        public static int toi(string s)
        {
            int value;
            return int.TryParse(s, out value) ? value : -1;
        }
    }
}
