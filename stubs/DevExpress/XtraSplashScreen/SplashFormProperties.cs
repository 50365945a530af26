// Stand-in for DevExpress DevExpress.XtraSplashScreen.SplashFormProperties, written from this project's callers.
namespace DevExpress.XtraSplashScreen
{
    public class SplashFormProperties
    {
        public SplashFormProperties() { }
        public SplashFormProperties(System.Windows.Forms.Form parentForm, bool useFadeInEffect, bool useFadeOutEffect) { ParentForm = parentForm; UseFadeInEffect = useFadeInEffect; UseFadeOutEffect = useFadeOutEffect; }

        public System.Windows.Forms.Form ParentForm { get; set; }
        public bool UseFadeInEffect { get; set; }
        public bool UseFadeOutEffect { get; set; }
    }
}
