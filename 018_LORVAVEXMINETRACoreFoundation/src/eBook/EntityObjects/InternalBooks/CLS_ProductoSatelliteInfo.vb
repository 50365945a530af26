' Describes one satellite product, with its version, location, executable, icon, license and
' dates, and names each property's column in Fieldnames.
Namespace eBook.EntityObjects.InternalBooks

    Public Class CLS_ProductoSatelliteInfo

        Public Property Id As Integer

        Public Property Name As String

        Public Property Version As String

        Public Property Description As String

        Public Property URL As String

        Public Property ExeFile As String

        Public Property Icon As String

        ''' <summary>
        ''' Date.MinValue equals the default Date, so the initializer only makes explicit that an
        ''' unassigned date holds the earliest possible value.
        ''' </summary>
        Public Property ExpirationDate As Date = Date.MinValue

        Public Property License As String

        Public Property InstallationDate As Date = Date.MinValue



        Public Class Fieldnames
            Public Const Id As String = "NUM_DOC"
            Public Const Name As String = "Name"
            Public Const Version As String = "Version"
            Public Const Description As String = "Description"
            Public Const URL As String = "URL"
            Public Const ExeFile As String = "ExeFile"
            Public Const Icon As String = "Icon"
            Public Const ExpirationDate As String = "ExpirationDate"
            Public Const InstallationDate As String = "InstallationDate"
            ''' <summary>
            ''' License is read from "ProductLicense" and Id from "NUM_DOC"; every other constant
            ''' matches its property name.
            ''' </summary>
            Public Const License As String = "ProductLicense"
        End Class

    End Class

End Namespace
