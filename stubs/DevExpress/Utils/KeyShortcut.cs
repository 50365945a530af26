// Stand-in for DevExpress DevExpress.Utils.KeyShortcut, written from this project's callers.
using System.Windows.Forms;

namespace DevExpress.Utils
{
    public class KeyShortcut
    {
        public KeyShortcut(Keys key) { Key = key; }
        public Keys Key { get; private set; }
    }
}
