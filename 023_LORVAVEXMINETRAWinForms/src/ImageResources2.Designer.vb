Option Strict On
Option Explicit On

'''<summary>
'''  Clase de recurso fuertemente tipado, para buscar cadenas traducidas, etc.
'''</summary>
<Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "15.0.0.0")> _
Friend NotInheritable Class ImageResources2

    Private Shared resourceMan As Global.System.Resources.ResourceManager

    Private Shared resourceCulture As Global.System.Globalization.CultureInfo

    '''<summary>
    '''  Devuelve la instancia de ResourceManager almacenada en caché utilizada por esta clase.
    '''</summary>
    Friend Shared Function GetResourceManager() As Global.System.Resources.ResourceManager
        If Object.ReferenceEquals(resourceMan, Nothing) Then
            resourceMan = New Global.System.Resources.ResourceManager(Global.StringTable.a(-680553015), GetType(ImageResources2).Assembly)
        End If
        Return resourceMan
    End Function

    '''<summary>
    '''  Devuelve la referencia cultural usada en las búsquedas de recursos mediante esta clase.
    '''</summary>
    Friend Shared Function GetResourceCulture() As Global.System.Globalization.CultureInfo
        Return resourceCulture
    End Function

    '''<summary>
    '''  Reemplaza la propiedad CurrentUICulture del subproceso actual para todas las
    '''  búsquedas de recursos mediante esta clase de recurso fuertemente tipado.
    '''</summary>
    Friend Shared Sub SetResourceCulture(ByVal culture As Global.System.Globalization.CultureInfo)
        resourceCulture = culture
    End Sub

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage01() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680553028), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage02() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680553063), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage03() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680553111), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage04() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680553164), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage05() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680553200), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage06() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680553219), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage07() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680553249), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage08() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680553299), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage09() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680553336), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage10() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680553386), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage11() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680553414), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage12() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680553460), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage13() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680552478), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage14() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680552499), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage15() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680552542), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage16() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680552564), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage17() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680552606), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage18() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680552640), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage19() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680552670), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage20() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680552690), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage21() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680552747), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage22() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680552784), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage23() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680552825), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage24() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680552853), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage25() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680552897), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage26() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680552948), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage27() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680551958), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage28() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680552003), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage29() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680552033), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage30() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680552090), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage31() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680552125), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage32() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680552171), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage33() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680552201), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage34() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680552226), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage35() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680552261), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage36() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680552307), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage37() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680552337), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage38() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680552394), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage39() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680552419), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage40() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680551451), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage41() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680551486), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage42() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680551512), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage43() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680551541), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage44() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680551597), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage45() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680551644), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage46() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680551666), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage47() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680551716), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage48() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680551746), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage49() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680551803), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage50() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680551836), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage51() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680551872), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage52() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680551898), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage53() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680551935), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage54() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680550943), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage55() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680550973), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage56() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680550993), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage57() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680551056), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage58() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680551073), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage59() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680551109), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage60() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680551166), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage61() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680551209), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage62() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680551237), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage63() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680551289), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage64() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680551323), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage65() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680551360), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage66() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680551402), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage67() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680550407), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage68() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680550452), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage69() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680550512), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage70() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680550543), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage71() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680550561), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage72() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680550595), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage73() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680550627), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage74() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680550662), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage75() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680550715), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
    '''</summary>
    Friend Shared Function GetImage76() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(Global.StringTable.a(-680550746), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
End Class
