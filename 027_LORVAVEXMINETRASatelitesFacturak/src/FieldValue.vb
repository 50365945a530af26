''' <summary>
''' Estructura que encapsula la información de un campo en el libro
''' </summary>
Public Structure FieldValue
    ''' <summary>
    ''' In a default FieldValue all three are Nothing. No property validates anything, so FieldType
    ''' need not agree with the text held in _Value.
    ''' </summary>
    Private _FieldName As String, _Value As String, _FieldType As Type

    Public Property FieldName() As String
        Get
            Return _FieldName
        End Get
        Set(ByVal value As String)
            _FieldName = value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes _Value, the field's value as text.
    ''' </summary>
    Public Property po() As String
        Get
            Return _Value
        End Get
        Set(ByVal value As String)
            _Value = value
        End Set
    End Property

    Public Property FieldType() As Type
        Get
            Return _FieldType
        End Get
        Set(value As Type)
            _FieldType = value
        End Set
    End Property
End Structure
