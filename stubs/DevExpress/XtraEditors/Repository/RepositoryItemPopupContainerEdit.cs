// Stand-in for DevExpress DevExpress.XtraEditors.Repository.RepositoryItemPopupContainerEdit, written from this project's callers.
namespace DevExpress.XtraEditors.Repository
{
    public class RepositoryItemPopupContainerEdit : RepositoryItemPopupBase
    {
        public PopupContainerControl PopupControl { get; set; }
        public bool ShowPopupCloseButton { get; set; } = true;
        public bool PopupSizeable { get; set; } = true;
        public System.Drawing.Size PopupFormMinSize { get; set; }

    }
}
