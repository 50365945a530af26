'''<summary>
'''  A strongly-typed resource class, for looking up images.
''' </summary>
<Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "15.0.0.0")> _
Friend NotInheritable Class ImageResources3

    ''' <summary>
    ''' All members are Shared and the class is NotInheritable, so it acts as a single lookup point
    ''' with one manager for the whole application, created on demand by GetResourceManager.
    ''' </summary>
    Private Shared resourceMan As Global.System.Resources.ResourceManager

    ''' <summary>
    ''' Stays Nothing until SetCulture is called with a culture. While it is Nothing,
    ''' ResourceManager uses the CurrentUICulture of whichever thread performs the lookup. When a
    ''' localized image is absent, it falls back to parent cultures and then to the neutral
    ''' resources.
    ''' </summary>
    Private Shared resourceCulture As Global.System.Globalization.CultureInfo

    '''<summary>
    '''  Returns the cached ResourceManager instance used by this class.
    ''' </summary>
    Friend Shared Function GetResourceManager() As Global.System.Resources.ResourceManager
        ' Built on the first call and kept in the shared field, so every accessor shares one
        ' manager and the resource sets it has already loaded.
        If Object.ReferenceEquals(resourceMan, Nothing) Then
            ' The base name passed here must match the manifest name of the embedded resource
            ' file. GetType(ImageResources3).Assembly ties every lookup to the assembly that
            ' contains this class. Moving the class into another project without its resources
            ' makes every accessor fail.
            Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager(StringTable.a(-680558344), GetType(ImageResources3).Assembly)
            ' The new manager is stored in the shared field only after its constructor has
            ' completed.
            resourceMan = temp
        End If
        ' The shared field is read again here instead of returning temp, so every call after the
        ' first skips the If block and gets the same cached manager. Two threads making the first
        ' call together can each pass the Nothing check and build a manager. The later assignment
        ' is the one kept. Both managers name the same base resources and assembly, so either one
        ' returns the same entries.
        Return resourceMan
    End Function

    '''<summary>
    '''  Returns the culture used for all resource lookups using this class.
    ''' </summary>
    Friend Shared Function GetCulture() As Global.System.Globalization.CultureInfo
        ' Returns Nothing unless SetCulture has been given a culture. Nothing here means lookups
        ' follow the calling thread's CurrentUICulture rather than a fixed culture.
        Return resourceCulture
    End Function

    '''<summary>
    '''  Overrides the current thread's CurrentUICulture property for all
    '''  resource lookups using this strongly typed resource class.
    ''' </summary>
    Friend Shared Sub SetCulture(ByVal value As Global.System.Globalization.CultureInfo)
        ' The culture is kept in a Shared field, so setting it changes lookups for every thread
        ' and every caller of this class at once, not only for the current thread. Passing Nothing
        ' restores the default behaviour, where each lookup uses the calling thread's
        ' CurrentUICulture. The new value affects only lookups made after this call; images
        ' already returned are not reloaded.
        resourceCulture = value
    End Sub

    ''' <summary>
    ''' Takes no arguments and needs no instance. The image it yields depends only on the embedded
    ''' resources and on the shared culture at the moment of the call.
    ''' </summary>
    Friend Shared Function Bitmap001() As System.Drawing.Bitmap
        ' Every BitmapNNN accessor follows this same pattern, so these rules hold for all of them.
        ' GetObject returns Nothing when no entry with the given name exists for the culture or
        ' any of its fallbacks, and CType passes Nothing through. A missing entry therefore
        ' reaches the caller as Nothing rather than as an exception. If the entry exists but holds
        ' something other than a Bitmap, the CType throws InvalidCastException. If the base
        ' resource set named in GetResourceManager cannot be found in the assembly at all,
        ' GetObject throws MissingManifestResourceException instead. Renaming or removing an image
        ' in the embedded resources is only noticed at run time, on the first call to the matching
        ' accessor.
        Return CType(GetResourceManager().GetObject(StringTable.a(-680542588), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap002() As System.Drawing.Bitmap
        ' The entry name comes from StringTable.a on every call rather than from a constant held
        ' in this class. It must match the name stored in the resources exactly, because the
        ' manager compares names case-sensitively unless its IgnoreCase property is set, and this
        ' class never sets it.
        Return CType(GetResourceManager().GetObject(StringTable.a(-680542622), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap003() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680542667), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap004() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680542704), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap005() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680558365), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap006() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680549896), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap007() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680549947), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap008() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680549969), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap009() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680550005), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap010() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680550052), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap011() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680550081), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap012() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680550137), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap013() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680550173), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap014() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680550220), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap015() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680550253), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap016() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680550297), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap017() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680550334), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap018() As System.Drawing.Bitmap
        ' GetResourceManager() is evaluated before the StringTable.a argument. The shared manager
        ' is therefore created and cached even when the later name lookup or the GetObject call
        ' fails.
        Return CType(GetResourceManager().GetObject(StringTable.a(-680550358), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap019() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680549387), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap020() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680549411), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap021() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680549448), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap022() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680549504), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap023() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680549533), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap024() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680549557), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap025() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680549610), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap026() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680549634), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap027() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680549671), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap028() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680558387), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap029() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680558423), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap030() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680549727), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap031() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680549751), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap032() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680549794), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap033() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680549828), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap034() As System.Drawing.Bitmap
        ' resourceCulture is read when this call runs, not captured earlier. Two calls to the same
        ' accessor can therefore resolve against different cultures if SetCulture runs between
        ' them.
        Return CType(GetResourceManager().GetObject(StringTable.a(-680549857), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap035() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680548871), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap036() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680548924), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap037() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680548957), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap038() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680549001), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap039() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680549035), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap040() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680549072), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap041() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680549091), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap042() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680549145), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap043() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680549196), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap044() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680549217), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap045() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680549278), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap046() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680549301), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap047() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680549348), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap048() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680548370), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap049() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680548420), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap050() As System.Drawing.Bitmap
        ' The result is typed as Bitmap, which derives from System.Drawing.Image, so it can be
        ' assigned wherever an Image is expected without a further cast.
        Return CType(GetResourceManager().GetObject(StringTable.a(-680548467), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap051() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680548522), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap052() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680548548), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap053() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680548582), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap054() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680548640), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap055() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680548658), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap056() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680548717), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap057() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680548764), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap058() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680548786), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap059() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680548847), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap060() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680547844), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap061() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680547900), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap062() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680547936), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap063() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680547959), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap064() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680547990), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap065() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680548023), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap066() As System.Drawing.Bitmap
        ' Each call repeats the whole lookup, including the StringTable.a call and the GetObject
        ' search through culture fallbacks. The class keeps no field per image, so a caller that
        ' needs the image many times can keep the returned reference instead of calling again.
        Return CType(GetResourceManager().GetObject(StringTable.a(-680548074), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap067() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680548104), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap068() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680548156), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap069() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680548192), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap070() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680548215), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap071() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680548241), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap072() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680548278), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap073() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680548311), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap074() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680547339), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap075() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680547370), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap076() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680547396), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap077() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680547426), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap078() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680547483), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap079() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680547518), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap080() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680547564), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap081() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680547595), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap082() As System.Drawing.Bitmap
        ' Every accessor reaches the resources only through GetResourceManager, so the base name
        ' and assembly chosen there apply to all of them. Changing that base name changes where
        ' every one of these entries is looked for.
        Return CType(GetResourceManager().GetObject(StringTable.a(-680547629), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap083() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680547652), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap084() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680547686), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap085() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680547717), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap086() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680547775), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap087() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680547806), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap088() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680547832), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap089() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680546839), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap090() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680558478), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap091() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680558500), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap092() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680546889), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap093() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680546914), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap094() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680546974), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap095() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680547000), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap096() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680547053), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap097() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680547079), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap098() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680547124), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap099() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680547158), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap100() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680547203), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap101() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680547240), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap102() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680547296), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap103() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680547322), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap104() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680546330), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap105() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680546365), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap106() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(StringTable.a(-680546386), resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Shared Function Bitmap107() As System.Drawing.Bitmap
        ' No accessor checks resourceCulture itself. GetObject accepts a Nothing culture, and that
        ' is how the default case reaches it. The accessors therefore take the same code path
        ' whether or not SetCulture has run, and differ only in which culture the manager
        ' resolves.
        Return CType(GetResourceManager().GetObject(StringTable.a(-680546417), resourceCulture), System.Drawing.Bitmap)
    End Function

End Class
