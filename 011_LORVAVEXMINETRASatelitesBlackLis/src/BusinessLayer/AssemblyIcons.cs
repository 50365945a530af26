using System.Drawing;

namespace LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer
{
    /// <summary>
    /// The installer's name, description and icons, under their hidden names. The texts are not in
    /// the repository: each gives its own name back; the icons are blank placeholders.
    /// </summary>
    internal static class AssemblyIcons
    {
        private static Bitmap Blank() { return new Bitmap(16, 16); }

        internal static string gl() { return nameof(gl); }
        internal static string gk() { return nameof(gk); }
        internal static Image t() { return Blank(); }
        internal static Image b() { return Blank(); }
        internal static Image c() { return Blank(); }
        internal static Image d() { return Blank(); }
        internal static Image e() { return Blank(); }
        internal static Image f() { return Blank(); }
        internal static Image fh() { return Blank(); }
        internal static Image g() { return Blank(); }
        internal static Image ge() { return Blank(); }
        internal static Image j() { return Blank(); }
        internal static Image k() { return Blank(); }
        internal static Image l() { return Blank(); }
        internal static Image n() { return Blank(); }
        internal static Image r() { return Blank(); }
        internal static Image u() { return Blank(); }
        internal static Image w() { return Blank(); }
    }
}
