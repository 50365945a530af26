namespace SATProcessWinForm.Properties
{
    /// <summary>
    /// Images of the forms' buttons (Resources.resx).
    /// </summary>
    internal class Resources
    {
        private static global::System.Resources.ResourceManager resourceMan;

        internal static global::System.Resources.ResourceManager ResourceManager
        {
            get
            {
                if (resourceMan == null)
                    resourceMan = new global::System.Resources.ResourceManager("SATProcessWinForm.Properties.Resources", typeof(Resources).Assembly);
                return resourceMan;
            }
        }

        internal static global::System.Drawing.Bitmap reset2_16x16
        {
            get { return (global::System.Drawing.Bitmap)ResourceManager.GetObject("reset2_16x16"); }
        }

        internal static global::System.Drawing.Bitmap reset2_32x32
        {
            get { return (global::System.Drawing.Bitmap)ResourceManager.GetObject("reset2_32x32"); }
        }
    }
}
