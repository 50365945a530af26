Option Strict On
Option Explicit On

'''<summary>
'''  Clase de recurso fuertemente tipado, para buscar cadenas traducidas, etc.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "15.0.0.0"),  _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
Friend Module ImageResources
    
    Private resourceMan As Global.System.Resources.ResourceManager
    
    Private resourceCulture As Global.System.Globalization.CultureInfo
    
    '''<summary>
    '''  Devuelve la instancia de ResourceManager almacenada en caché utilizada por esta clase.
    '''</summary>
    Friend Function GetResourceManager() As Global.System.Resources.ResourceManager
        If Object.ReferenceEquals(resourceMan, Nothing) Then
            resourceMan = New Global.System.Resources.ResourceManager(StringTable.a(-680542575), GetType(ImageResources).Assembly)
        End If
        Return resourceMan
    End Function
    
    Friend Function GetResourceCulture() As Global.System.Globalization.CultureInfo
        Return resourceCulture
    End Function
    
    '''<summary>
    '''  Reemplaza la propiedad CurrentUICulture del subproceso actual para todas las
    '''  búsquedas de recursos mediante esta clase de recurso fuertemente tipado.
    '''</summary>
    Friend Sub SetResourceCulture(ByVal culture As Global.System.Globalization.CultureInfo)
        resourceCulture = culture
    End Sub
    
    Friend Function GetImage001() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680542588), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage002() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680542622), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage003() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680542667), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage004() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680542704), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage005() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680549896), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage006() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680549947), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage007() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680549969), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage008() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680550005), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage009() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680550052), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage010() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680550081), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage011() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680550137), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage012() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680550173), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage013() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680550220), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage014() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680550253), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage015() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680550297), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage016() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680550334), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage017() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680550358), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage018() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680549387), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage019() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680549411), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage020() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680549448), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage021() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680549504), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage022() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680549533), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage023() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680549557), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage024() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680549610), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage025() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680549634), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage026() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680549671), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage027() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680549727), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage028() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680549751), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage029() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680549794), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage030() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680549828), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage031() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680549857), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage032() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680548871), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage033() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680548924), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage034() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680548957), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage035() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680549001), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage036() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680549035), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage037() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680549072), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage038() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680549091), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage039() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680549145), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage040() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680549196), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage041() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680549217), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage042() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680549278), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage043() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680549301), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage044() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680549348), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage045() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680548370), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage046() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680548420), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage047() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680548467), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage048() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680548522), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage049() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680548548), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage050() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680548582), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage051() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680548640), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage052() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680548658), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage053() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680548717), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage054() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680548764), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage055() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680548786), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage056() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680548847), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage057() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680547844), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage058() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680547900), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage059() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680547936), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage060() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680547959), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage061() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680547990), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage062() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680548023), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage063() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680548074), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage064() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680548104), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage065() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680548156), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage066() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680548192), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage067() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680548215), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage068() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680548241), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage069() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680548278), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage070() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680548311), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage071() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680547339), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage072() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680547370), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage073() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680547396), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage074() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680547426), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage075() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680547483), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage076() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680547518), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage077() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680547564), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage078() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680547595), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage079() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680547629), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage080() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680547652), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage081() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680547686), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage082() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680547717), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage083() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680547775), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage084() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680547806), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage085() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680547832), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage086() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680546839), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage087() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680546889), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage088() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680546914), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage089() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680546974), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage090() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680547000), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage091() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680547053), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage092() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680547079), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage093() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680547124), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage094() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680547158), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage095() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680547203), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage096() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680547240), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage097() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680547296), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage098() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680547322), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage099() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680546330), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage100() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680546365), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage101() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680546386), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
    
    Friend Function GetImage102() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.a(-680546417), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
End Module
