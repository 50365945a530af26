' Holds one layout's file settings: name, description, file extension, how values are separated,
' the separator, the line ending and the decimal separator. FieldNames gives each column, and
' SeparationTypes names the separation modes.
Namespace eBook.EntityObjects.InternalBooks
Public Class CLS_eLayoutConfig_Info


    ''' <summary>
    ''' Indicates the control's id assigned in database.
    ''' </summary>
    Public Property Id() As Integer


    Public Property Name As String


    Public Property Description As String

    Public Property FileExtention As String


    Public Property SeparationType As Integer

    Public Property Separator As String

    Public Property EndLine As String

    Public Property DecimalSeparator As String

    Public Class FieldNames

        Public Const Id As String = "NUM_DOC"
        Public Const Name As String = "Name"
        Public Const Description As String = "Description"
        Public Const FileExtention As String = "FileExtention"
        Public Const SeparationType As String = "SeparationType"
        Public Const Separator As String = "Separator"
        Public Const EndLine As String = "EndLine"
        Public Const DecimalSeparator As String = "DecimalSeparator"
    End Class


    Public Enum SeparationTypes
        Separador = 0
        ''' <summary>
        ''' Longitud has no explicit value, so it takes the next one after Separador = 0, which is
        ''' 1.
        ''' </summary>
        Longitud
    End Enum
End Class
End Namespace
