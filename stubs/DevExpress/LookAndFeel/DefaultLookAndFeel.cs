// Stand-in for DevExpress DevExpress.LookAndFeel.DefaultLookAndFeel, written from this project's callers.
using System.ComponentModel;

namespace DevExpress.LookAndFeel
{
    /// <summary>The application's default skin settings (UserLookAndFeel.Default).</summary>
    public class DefaultLookAndFeel : Component
    {
        public DefaultLookAndFeel() { }
        public DefaultLookAndFeel(IContainer container) { if (container != null) container.Add(this); }

        public UserLookAndFeel LookAndFeel { get { return UserLookAndFeel.Default; } }
    }
}
