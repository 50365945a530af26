// Stand-in for DevExpress DevExpress.Utils.SerializableAppearanceObject, written from this project's callers.
namespace DevExpress.Utils
{
    public class SerializableAppearanceObject : AppearanceObject
    {
    }
}
