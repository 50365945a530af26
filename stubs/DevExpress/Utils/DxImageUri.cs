// Stand-in for DevExpress DevExpress.Utils.DxImageUri, written from this project's callers.
namespace DevExpress.Utils
{
    /// <summary>The name of an image of the DevExpress image gallery ("Apply", "pdf%20viewer/next"); a text converts to it.</summary>
    public class DxImageUri
    {
        public string Uri { get; set; }

        public static implicit operator DxImageUri(string uri) { return new DxImageUri { Uri = uri }; }
    }
}
