' Holds one Enajenantes row as an Integer key, five strings and a Decimal percentage, with
' DataBaseFieldName naming the column that goes with each property. The properties only store and
' return their fields and apply no checks. Its shape and column names are the same as those of
' CLS_DatosAdquiriente, but nothing links the two types, so edits to one have to be repeated by
' hand in the other.
Namespace EntityObjects


    Public Class CLS_DatosEnajenantes

        ''' <summary>
        ''' ID is paired with Num_Doc, while every other constant is spelled the same as its
        ''' property.
        ''' </summary>
        Public Class DataBaseFieldName

            Public Const ID As String = "Num_Doc"
            Public Const CoproSocConyugalE As String = "CoproSocConyugalE"
            Public Const Nombre As String = "Nombre"
            Public Const ApellidoPaterno As String = "ApellidoPaterno"
            Public Const ApellidoMaterno As String = "ApellidoMaterno"
            Public Const RFC As String = "RFC"
            Public Const CURP As String = "CURP"
            Public Const Porcentaje As String = "Porcentaje"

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
        ''' This field and the other string fields are declared without a value, so they read
        ''' Nothing on a new instance, not an empty string.
        ''' </summary>
        Private m_CoproSocConyugalE As String

        Public Property CoproSocConyugalE As String
            Get
                Return m_CoproSocConyugalE
            End Get
            Set(value As String)
                m_CoproSocConyugalE = value
            End Set
        End Property

        Private m_Nombre As String

        Public Property Nombre As String
            Get
                Return m_Nombre
            End Get
            Set(value As String)
                m_Nombre = value
            End Set
        End Property

        Private m_ApellidoPaterno As String

        Public Property ApellidoPaterno As String
            Get
                Return m_ApellidoPaterno
            End Get
            Set(value As String)
                m_ApellidoPaterno = value
            End Set
        End Property

        Private m_ApellidoMaterno As String

        Public Property ApellidoMaterno As String
            Get
                Return m_ApellidoMaterno
            End Get
            Set(value As String)
                m_ApellidoMaterno = value
            End Set
        End Property

        Private m_CURP As String

        Public Property CURP As String
            Get
                Return m_CURP
            End Get
            Set(value As String)
                m_CURP = value
            End Set
        End Property

        Private m_RFC As String

        Public Property RFC As String
            Get
                Return m_RFC
            End Get
            Set(value As String)
                m_RFC = value
            End Set
        End Property

        ''' <summary>
        ''' An unset percentage reads 0, the same as one set to 0. The setter imposes no range, so a
        ''' value such as 150 or -5 is stored as given.
        ''' </summary>
        Private m_Porcentaje As Decimal

        Public Property Porcentaje As Decimal
            Get
                Return m_Porcentaje
            End Get
            Set(value As Decimal)
                m_Porcentaje = value
            End Set
        End Property

    End Class

End Namespace
