Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects

Namespace Chk_Net.BusinessLayer
''' <summary>
''' Objeto da acceso a datos de CLS_LocalLicense
''' </summary>
''' <remarks></remarks>
Public Class CLS_LocalLicense
    Dim LocalLicenseDAL As New DataLayer.CLS_LocalLicense

    ''' <summary>
    ''' Obtiene el único registro del modelo de CLS_LocalLicense
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetEntityObject() As CLS_LocalLicenseInfo
        Return LocalLicenseDAL.GetEntityObject()
    End Function

    ''' <summary>
    ''' Guarda el objeto de CLS_LocalLicense
    ''' </summary>
    ''' <param name="LocalLicenseInfo">objeto CLS_LocalLicense</param>
    ''' <remarks></remarks>
    Public Function Save(ByVal LocalLicenseInfo As CLS_LocalLicenseInfo) As Int32
        If LocalLicenseInfo IsNot Nothing Then
            Return LocalLicenseDAL.Save(LocalLicenseInfo)
        Else

        End If
    End Function

    ''' <summary>
    ''' Guardar datos sobre la base de datos de configuracion 
    ''' </summary>
    ''' <param name="LicenseInfo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SaveDbMinetraLocal(ByVal LicenseInfo As CLS_LicenseInfo) As Int32
        Return LocalLicenseDAL.SaveDbMinetraLocal(LicenseInfo)
    End Function

    ''' <summary>
    ''' Actualizar la informacion para el registro de la licencia local
    ''' </summary>
    ''' <param name="LocalLicenseInfo">Objeto del registro de licencia local</param>
    ''' <returns></returns>
    Public Function Update(ByVal LocalLicenseInfo As CLS_LocalLicenseInfo) As Integer
        If LocalLicenseInfo IsNot Nothing Then
            Return LocalLicenseDAL.Update(LocalLicenseInfo)
        End If
    End Function
End Class
End Namespace
