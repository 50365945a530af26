Namespace EntityObjects

    ''' <summary>
    ''' Describe un campo de una tabla
    ''' </summary>
    Public Structure FieldValue
        ''' <summary>
        ''' A structure, so assignment copies it and editing a copy leaves the original unchanged. A
        ''' default instance has FieldName, FieldValue and FieldType all Nothing.
        ''' </summary>
        Private _fieldName As String
        ''' <summary>
        ''' Nombre del campo, debe ser el mismo nombre que en la base de datos
        ''' </summary>
        ''' <value>String con el nombre del campo</value>
        ''' <returns>String con el nombre del campo</returns>
        Public Property FieldName() As String
            Get
                Return _fieldName
            End Get
            Set(ByVal Value As String)
                _fieldName = Value
            End Set
        End Property

        Private _fieldValue As String
        ''' <summary>
        ''' Valor del campo, debe estar en la cadena de acuerdo al tipo del campo
        ''' <example>Si el campo es de tipo Date, debe estar en formato yyyy-mm-dd</example>
        ''' <example>Si el campo es de tipo money, no dbea enviar el símbolo de pesos</example>
        ''' </summary>
        ''' <value>Valor del campo</value>
        ''' <returns>String con el valor del campo</returns>
        Public Property FieldValue() As String
            Get
                Return _fieldValue
            End Get
            Set(ByVal Value As String)
                _fieldValue = Value
            End Set
        End Property

        Private _fieldType As Type
        ''' <summary>
        ''' Tipo del campo (System.type), no debe encontrarse como cadena
        ''' <example>fieldtipe=GetType(System.DateTime)</example>
        ''' <example>fieldtype=GetType(System.Boolean)</example>
        ''' </summary>
        ''' <value>Type</value>
        ''' <returns>System.Type</returns>
        Public Property FieldType() As Type
            Get
                Return _fieldType
            End Get
            Set(ByVal Value As Type)
                _fieldType = Value
            End Set
        End Property


    End Structure

End Namespace
