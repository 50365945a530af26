' Holds one notary row: an Integer key, the CURP, the notary number, the EntidadFederativa and the
' Adscripcion, with DataBaseFieldName naming the matching columns. Each property is an unchecked
' pass-through to its private field.
Namespace EntityObjects


    Public Class CLS_DatosNotario

        ''' <summary>
        ''' The Curp property pairs with the upper-case CURP column, and ID pairs with Num_Doc.
        ''' </summary>
        Public Class DataBaseFieldName

            Public Const ID As String = "Num_Doc"
            Public Const Curp As String = "CURP"
            Public Const NumNotaria As String = "NumNotaria"
            Public Const EntidadFederativa As String = "EntidadFederativa"
            Public Const Adscripcion As String = "Adscripcion"

        End Class

        Private m_ID As Integer

        Public Property ID As Integer
            Get
                Return m_ID
            End Get
            Set(value As Integer)
                m_ID = value
            End Set
        End Property

        ''' <summary>
        ''' The strings in this class have no initializer and stay Nothing until they are set.
        ''' </summary>
        Private m_Curp As String

        Public Property Curp As String
            Get
                Return m_Curp
            End Get
            Set(value As String)
                m_Curp = value
            End Set
        End Property

        ''' <summary>
        ''' Stored as an Integer, so a notary number that is not purely numeric, or that lies
        ''' outside the Int32 range, cannot be held here. An unset value reads 0.
        ''' </summary>
        Private m_NumNotaria As Integer

        Public Property NumNotaria As Integer
            Get
                Return m_NumNotaria
            End Get
            Set(value As Integer)
                m_NumNotaria = value
            End Set
        End Property

        Private m_EntidadFederativa As String

        Public Property EntidadFederativa As String
            Get
                Return m_EntidadFederativa
            End Get
            Set(value As String)
                m_EntidadFederativa = value
            End Set
        End Property

        Private m_Adscripcion As String

        Public Property Adscripcion As String
            Get
                Return m_Adscripcion
            End Get
            Set(value As String)
                m_Adscripcion = value
            End Set
        End Property

    End Class

End Namespace
