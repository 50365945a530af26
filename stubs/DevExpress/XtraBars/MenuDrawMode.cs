// Stand-in for DevExpress DevExpress.XtraBars.MenuDrawMode, written from this project's callers.
namespace DevExpress.XtraBars
{
    public enum MenuDrawMode { Default, LargeImagesTextDescription, LargeImagesTextInMenu }
}
