' Passes local license entities between callers and a single data-layer instance held in a private
' field, forwarding each read and save to it unchanged.
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.DataLayer

Namespace Chk_Net.BusinessLayer
Public Class CLS_LocalLicense

    Private _cAOLocalLicence As New DataLayer.CLS_LocalLicense


    Public Function GetEntityObject() As EntityObjects.CLS_LocalLicenseInfo
        Return _cAOLocalLicence.GetEntityObject()
    End Function

    Public Function Save(ByVal LocalLicenseInfo As EntityObjects.CLS_LocalLicenseInfo) As Integer

        ' A Nothing argument skips the data layer, and the function then returns the Integer
        ' default of 0.
        If Not LocalLicenseInfo Is Nothing Then
            Return _cAOLocalLicence.Save(LocalLicenseInfo)
        End If

    End Function

    Public Function SaveDbMinetraLocal(ByVal LicenseInfo As EntityObjects.CLS_LicenseInfo) As Integer

        Return _cAOLocalLicence.SaveDbMinetraLocal(LicenseInfo)

    End Function

End Class
End Namespace
