''' <summary>
''' Stand-in for the lookups of CancelaNET's hidden strings (BUILD.md "Hidden strings"): a number's
''' text is the number itself, a named text its name; nothing is decoded.
''' </summary>
Namespace Global
Friend NotInheritable Class ResourceStrings

    Public Shared Function GetString(ByVal n As Integer) As String
        Return n.ToString()
    End Function

    Public Shared Function a(ByVal n As Integer) As String
        Return n.ToString()
    End Function

End Class
End Namespace

Friend NotInheritable Class StringsCancelaNETWinExe
    Public Const EMAIL_EMISOR As String = "EMAIL_EMISOR"
    Public Const IDGuardata As String = "IDGuardata"
    Public Const LBLCancelancdoCFDI As String = "LBLCancelancdoCFDI"
    Public Const LBLDescargandoAcuse As String = "LBLDescargandoAcuse"
    Public Const RFCProveedor As String = "RFCProveedor"
    Public Const UUID As String = "UUID"
    Public Const UUID_Timbrado_Por_Sat As String = "UUID_Timbrado_Por_Sat"
    Public Const WMBanner As String = "WMBanner"
End Class

''' <summary>The images the status window's designer reads (blank placeholders, in My.Resources).</summary>
Friend Module ImageResources
    Friend ReadOnly Property _117_PreviousVersions_16x16_72 As Drawing.Bitmap = CType(My.Resources.ResourceManager.GetObject("_117_PreviousVersions_16x16_72"), Drawing.Bitmap)
End Module
