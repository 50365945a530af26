using System.Resources;

namespace LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.Properties
{
    /// <summary>
    /// The library's resources (Resources.resx): the Crystal templates of the RFC verification
    /// reports, which the first commit does not hold (blank placeholders), and the installer's script of
    /// the 69-B procedure (A69B_SP), which it does not hold either: the procedure with the parameters
    /// InsertBookA69B passes and an empty body, whose body the list download writes.
    /// </summary>
    internal static class Resources
    {
        private static readonly ResourceManager Manager = new ResourceManager(typeof(Resources).FullName, typeof(Resources).Assembly);

        internal static byte[] MEO005verificaciondeRFC { get { return (byte[])Manager.GetObject(nameof(MEO005verificaciondeRFC)); } }

        internal static byte[] MEO005verificaciondeRFC69B { get { return (byte[])Manager.GetObject(nameof(MEO005verificaciondeRFC69B)); } }

        internal static string A69B_SP { get { return Manager.GetString(nameof(A69B_SP)); } }
    }
}
