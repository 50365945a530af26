
[global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "15.0.0.0")]
[global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
internal sealed class ImageResources {
    private static global::System.Resources.ResourceManager resourceManager;
    private static global::System.Globalization.CultureInfo resourceCulture;
    
    internal static global::System.Resources.ResourceManager GetResourceManager() {
        if ((resourceManager == null)) {
            global::System.Resources.ResourceManager 
                    temp = new global::System.Resources.ResourceManager(Ra.a(966334342), typeof(ImageResources).Assembly);
            resourceManager = temp;
        }
        return resourceManager;
    }
    
    internal static global::System.Globalization.CultureInfo GetResourceCulture() {
        return resourceCulture;
    }
    
    internal static void SetResourceCulture(global::System.Globalization.CultureInfo culture) {
        resourceCulture = culture;
    }
    
    internal static global::System.Drawing.Bitmap GetBitmapOne() {
        object obj = GetResourceManager().GetObject(Ra.a(966354840), resourceCulture);
        return ((global::System.Drawing.Bitmap)(obj));
    }
    internal static global::System.Drawing.Bitmap GetBitmapTwo() {
        object obj = GetResourceManager().GetObject(Ra.a(966334355), resourceCulture);
        return ((global::System.Drawing.Bitmap)(obj));
    }
    internal static global::System.Drawing.Bitmap GetBitmapThree() {
        object obj = GetResourceManager().GetObject(Ra.a(966334308), resourceCulture);
        return ((global::System.Drawing.Bitmap)(obj));
    }
    internal static global::System.Drawing.Bitmap GetBitmapFour() {
        object obj = GetResourceManager().GetObject(Ra.a(966334331), resourceCulture);
        return ((global::System.Drawing.Bitmap)(obj));
    }
    internal static global::System.Drawing.Bitmap GetBitmapFive() {
        object obj = GetResourceManager().GetObject(Ra.a(966334281), resourceCulture);
        return ((global::System.Drawing.Bitmap)(obj));
    }
    internal static global::System.Drawing.Bitmap GetBitmapSix() {
        object obj = GetResourceManager().GetObject(Ra.a(966341781), resourceCulture);
        return ((global::System.Drawing.Bitmap)(obj));
    }
    internal static global::System.Drawing.Bitmap GetBitmapSeven() {
        object obj = GetResourceManager().GetObject(Ra.a(966334299), resourceCulture);
        return ((global::System.Drawing.Bitmap)(obj));
    }
    
    internal static global::System.Drawing.Icon GetIcon() {
        object obj = GetResourceManager().GetObject(Ra.a(966334253), resourceCulture);
        return ((global::System.Drawing.Icon)(obj));
    }
    
    internal static string GetText() {
        return GetResourceManager().GetString(Ra.a(966334213), resourceCulture);
    }
    
    internal static global::System.Drawing.Bitmap GetBitmapEight() {
        object obj = GetResourceManager().GetObject(Ra.a(966334235), resourceCulture);
        return ((global::System.Drawing.Bitmap)(obj));
    }
    internal static global::System.Drawing.Bitmap GetBitmapNine() {
        object obj = GetResourceManager().GetObject(Ra.a(966334184), resourceCulture);
        return ((global::System.Drawing.Bitmap)(obj));
    }
    internal static global::System.Drawing.Bitmap GetBitmapTen() {
        object obj = GetResourceManager().GetObject(Ra.a(966334150), resourceCulture);
        return ((global::System.Drawing.Bitmap)(obj));
    }
}
