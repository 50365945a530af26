// Stand-in for DevExpress DevExpress.XtraGrid.Views.Grid.EditFormModifiedAction, written from this project's callers.
namespace DevExpress.XtraGrid.Views.Grid
{
    public enum EditFormModifiedAction { Default, Save, Cancel, Nothing }
}
