Namespace Estuder.EntityObjects
''' <summary>
''' Because ProductVersion is a Const, its value is copied into each assembly that reads it, and
''' those assemblies must be rebuilt when it changes.
''' </summary>
Public Class CLS_ProductInfo
    ''' <summary>
    ''' Identificador de esta versión de Estuder.
    ''' </summary>
    Public Const ProductVersion As String = "5.1.0.36"

    ''' <summary>
    ''' Nombre del campo Id.
    ''' </summary>
    Public Const Field_Id As String = "Id"

    ''' <summary>
    ''' Nombre del campo versión.
    ''' </summary>
    Public Const Field_EstuderVersion As String = "EstuderVersion"

    ''' <summary>Table that holds the installed Estuder version (one row).</summary>
    Public Const TABLE_NAME As String = "PRODUCT_INFO"

    ''' <summary>Column names.</summary>
    Public Class FN
        Public Const ID As String = Field_Id
        Public Const EstuderVersion As String = Field_EstuderVersion
    End Class


    Private mId As Long
    ''' <summary>
    ''' Identificador del producto (registro).
    ''' </summary>
    Public Property Id() As Long
        Get
            Return mId
        End Get
        Set(ByVal Value As Long)
            mId = Value
        End Set
    End Property

    Private mEstuderVersion As String = String.Empty
    ''' <summary>
    ''' Versión del Estuder instalado.
    ''' </summary>
    Public Property EstuderVersion() As String
        Get
            Return mEstuderVersion
        End Get
        Set(ByVal Value As String)
            mEstuderVersion = Value
        End Set
    End Property

    Sub New()
        ' This runs after the field initializer. EstuderVersion is not taken from ProductVersion.
        mEstuderVersion = "<ESTUDER_VERSION>"
    End Sub
End Class
End Namespace
