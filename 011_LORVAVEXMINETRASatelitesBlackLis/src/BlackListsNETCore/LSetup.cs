namespace BlackListsNETCore
{
    /// <summary>
    /// The service's hidden settings texts (the parameters file it writes and the system key). They
    /// are not in the repository: each gives its own name back.
    /// </summary>
    internal static class LSetup
    {
        internal static string gj() { return nameof(gj); }
        internal static string gl() { return nameof(gl); }
    }
}
