// Stand-in for DevExpress DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit, written from this project's callers.
using System;

namespace DevExpress.XtraEditors.Repository
{
    /// <summary>A link editor kind; a grid cell edited with it raises Click when clicked.</summary>
    public class RepositoryItemHyperLinkEdit : RepositoryItemButtonEdit
    {
        public bool SingleClick { get; set; }

    }
}
