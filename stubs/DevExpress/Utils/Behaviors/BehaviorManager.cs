// Stand-in for DevExpress DevExpress.Utils.Behaviors.BehaviorManager, written from this project's callers.
using System.ComponentModel;

namespace DevExpress.Utils.Behaviors
{
    /// <summary>Holds behaviours attached to controls; the designers attach none that the stand-in needs.</summary>
    public class BehaviorManager : Component, ISupportInitialize
    {
        public BehaviorManager() { }
        public BehaviorManager(IContainer container) { if (container != null) container.Add(this); }

        public void BeginInit() { }
        public void EndInit() { }
    }
}
