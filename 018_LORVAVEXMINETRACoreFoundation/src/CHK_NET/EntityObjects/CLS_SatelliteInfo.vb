' Holds licence state for one program, identified by program code and serial key, as bare
' properties whose FieldName keys equal the property names character for character.
Imports LORVAVEX.MINETRA.Common

Namespace CHK_NET.EntityObjects
    Public Class CLS_SatelliteInfo
        Public class FieldName
            Public const ProgramCode As String = "ProgramCode"
            Public const SerialKey As String = "SerialKey"
            Public const CreationDate As String = "CreationDate"
            Public const IsActive As String = "IsActive"
            Public const ExpirationDate As String = "ExpirationDate"
            Public const Version As String = "Version"
            Public const LicenseEnabled As String = "LicenseEnabled"
            Public const VerificationDate As String = "VerificationDate"
        End Class
        
        ''' <summary>
        ''' None of these properties has an initializer: strings start as Nothing, dates as
        ''' Date.MinValue and booleans as False until they are set.
        ''' </summary>
        Public Property ProgramCode                      As String
        Public Property SerialKey                        As String
        Public Property CreationDate                     As Date
        Public Property IsActive                         As Boolean
        Public Property ExpirationDate                   As Date
        Public Property Version                          As String
        Public Property LicenseEnabled                   As Boolean
        Public Property VerificationDate                 As Date
    End Class
End Namespace
