namespace CFDLib.Entities
{
    /// <summary>Values shared by the complements.</summary>
    public static class General
    {
        /// <summary>The version of the local taxes complement (implocal).</summary>
        public const string Version = "1.0";
    }
}
