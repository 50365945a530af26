' Stores an Id, Clave and Descripcion in private backing fields behind pass-through properties.
' The nested FieldNames class gives the field name for each, with Id stored as Num_Doc.
Namespace eBOOK.EntityObjects.InternalBooks
Public Class CLS_TipoMovimientosInfo
    Private m_Id As Integer
    Private m_Clave As String
    Private m_Descripcion As String

    Public Property Id() As Integer
        Get
            Return m_Id
        End Get
        Set(ByVal Value As Integer)
            m_Id = Value
        End Set
    End Property

    Public Property Clave() As String
        Get
            Return m_Clave
        End Get
        Set(ByVal value As String)
            m_Clave = value
        End Set
    End Property

    Public Property Descripcion() As String
        Get
            Return m_Descripcion
        End Get
        Set(ByVal Value As String)
            m_Descripcion = Value
        End Set
    End Property

    ''' <summary>
    ''' These are constants shared by every instance; the values for Clave and Descripcion equal
    ''' their names, but the one for Id does not.
    ''' </summary>
    Public Class FieldNames
        Public Const Clave As String = "Clave"
        Public Const Descripcion As String = "Descripcion"
        Public Const Id As String = "Num_Doc"
    End Class

End Class
End Namespace
