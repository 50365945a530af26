// Stand-in for DevExpress DevExpress.XtraGrid.Views.Grid.MasterRowGetRelationNameEventArgs, written from this project's callers.
using System;

namespace DevExpress.XtraGrid.Views.Grid
{
    public class MasterRowGetRelationNameEventArgs : EventArgs
    {
        public MasterRowGetRelationNameEventArgs(int rowHandle, int relationIndex, string relationName) { RowHandle = rowHandle; RelationIndex = relationIndex; RelationName = relationName; }
        public int RowHandle { get; private set; }
        public int RelationIndex { get; private set; }
        public string RelationName { get; set; }
    }

    public delegate void MasterRowGetRelationNameEventHandler(object sender, MasterRowGetRelationNameEventArgs e);
}
