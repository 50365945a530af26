' Carries one project variable, located by program, section and variable name, with separate slots
' for key, text, number, date and file values. A nested class gives the database column name for
' each slot. Callers fill and read the properties directly, and the class holds no logic.
Namespace eBook.EntityObjects.InternalBooks
    Public Class CLS_ProjectVariableInfo


#Region " Class DBFieldName "

        Public Class DBFieldName

            ''' <summary>
            ''' The key column is spelled Num_doc here, unlike NUM_DOC in the sibling entities.
            ''' </summary>
            Public Const Id As String = "Num_doc"
            Public Const ProgramName As String = "ProgramName"
            Public Const SectionName As String = "SectionName"
            Public Const VariableName As String = "VariableName"
            Public Const VariableType As String = "VariableType"
            Public Const ValueType As String = "ValueType"
            Public Const ClaveValue As String = "ClaveValue"
            Public Const TextoValue As String = "TextoValue"
            Public Const NumeroValue As String = "NumeroValue"
            Public Const FechaValue As String = "FechaValue"
            Public Const FileValue As String = "FileValue"

        End Class

#End Region

#Region " Attributes "

        ''' <summary>
        ''' These are public backing fields for FechaValue and FileValue, so writes made through
        ''' them bypass the properties. FechaValue starts at DateTime.MinValue.
        ''' </summary>
        Public m_FechaValue As DateTime

        Public m_FileValue As String

#End Region

#Region " Properties "

        Public Property Id() As Integer

        Public Property ProgramName() As String = String.Empty

        Public Property SectionName() As String = String.Empty

        Public Property VariableName() As String = String.Empty

        Public Property VariableType() As String = String.Empty

        Public Property ValueType() As String = String.Empty

        Public Property ClaveValue() As String = String.Empty

        Public Property TextoValue() As String = String.Empty

        Public Property NumeroValue() As Double

        Public Property FechaValue As DateTime
            Get
                Return m_FechaValue
            End Get
            Set(value As DateTime)
                m_FechaValue = value
            End Set
        End Property

        ''' <summary>
        ''' The other string properties start as String.Empty, but FileValue starts as Nothing
        ''' because its backing field has no initializer.
        ''' </summary>
        Public Property FileValue As String
            Get
                Return m_FileValue
            End Get
            Set(value As String)
                m_FileValue = value
            End Set
        End Property

#End Region

    End Class
End Namespace
