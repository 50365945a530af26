// Stand-in for DevExpress DevExpress.Data.SelectionChangedEventArgs, written from this project's callers.
using System;
using System.ComponentModel;

namespace DevExpress.Data
{
    /// <summary>A row added to (Add) or removed from (Remove) a view's selection, or the whole selection changed (Refresh).</summary>
    public class SelectionChangedEventArgs : EventArgs
    {
        public SelectionChangedEventArgs() : this(CollectionChangeAction.Refresh, int.MinValue) { }
        public SelectionChangedEventArgs(CollectionChangeAction action, int controllerRow) { Action = action; ControllerRow = controllerRow; }
        public CollectionChangeAction Action { get; private set; }
        public int ControllerRow { get; private set; }
    }
}
