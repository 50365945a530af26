namespace lib_wsV5
{
    /// <summary>The address of the Comercio Digital V5 web service that H5 calls.</summary>
    public static class wsV5
    {
        public static string host = global::CFDLib.Properties.Settings.Default.CFDLib_lib_wsV5_host;
    }
}
