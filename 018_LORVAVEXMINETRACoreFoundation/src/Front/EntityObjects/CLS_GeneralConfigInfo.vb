' Holds the general configuration for process generation as a flat record of integer identifiers,
' each paired with a constant that names its column. BookName labels the whole record, the Field_
' constants give the column names, and the properties are plain get/set wrappers over private
' fields. The class does no loading, saving or validation itself. Any mapping from a row onto
' these properties happens outside it.
Namespace Front.EntityObjects

    ''' <summary>
    ''' Representa la información de configuracion general para la generacion de proceso
    ''' </summary>
    Public Class CLS_GeneralConfigInfo

        ''' <summary>
        ''' A single name for the whole configuration record, kept separate from the per-column
        ''' names below.
        ''' </summary>
        Public Const BookName As String = "iFrontGeneralConfig"

#Region "Constantes : Os campos que conforman las columnas en el recordset"
        ''' <summary>
        ''' The identifier column is "num_doc", not "Id". Code that looks up the key by the
        ''' property's name will not find it, so use this constant.
        ''' </summary>
        Public Const Field_Id As String = "num_doc"
        Public Const Field_Tab_EstBookId As String = "Tab_EstBookId"
        Public Const Field_Tabcia73BookId As String = "Tabcia73BookId"
        Public Const Field_Db_DatosBookId As String = "Db_DatosBookId"
        Public Const Field_Db_CapctBookId As String = "Db_CapctBookId"
        Public Const Field_Tab_tcBookId As String = "Tab_tcBookId"
        Public Const Field_Tab_htBookId As String = "Tab_htBookId"
        Public Const Field_TabConfBookId As String = "TabConfBookId"
        Public Const Field_FR240010BookId As String = "FR240010BookId"
#End Region

#Region "Propiedades de la clase"

#Region "Propiedades de la clase : Identificadores"
        ''' <summary>
        ''' Every backing field here is an Integer with no initializer, so each property reads 0
        ''' until set. The setters accept any value, negatives included, without checks.
        ''' </summary>
        Private a_Id As Integer
        Public Property Id() As Integer
            Get
                Return Me.a_Id
            End Get
            Set(ByVal value As Integer)
                Me.a_Id = value
            End Set
        End Property

#End Region

        ''' <summary>
        ''' Each remaining pair follows the same pattern, and its Field_ constant holds exactly the
        ''' property's name, unlike Field_Id.
        ''' </summary>
        Private a_Tab_EstBookId As Integer
        Public Property Tab_EstBookId() As Integer
            Get
                Return Me.a_Tab_EstBookId
            End Get
            Set(ByVal value As Integer)
                Me.a_Tab_EstBookId = value
            End Set
        End Property

        Private a_Tabcia73BookId As Integer
        Public Property Tabcia73BookId() As Integer
            Get
                Return Me.a_Tabcia73BookId
            End Get
            Set(ByVal value As Integer)
                Me.a_Tabcia73BookId = value
            End Set
        End Property

        Private a_Db_DatosBookId As Integer
        Public Property Db_DatosBookId() As Integer
            Get
                Return Me.a_Db_DatosBookId
            End Get
            Set(ByVal value As Integer)
                Me.a_Db_DatosBookId = value
            End Set
        End Property

        Private a_Db_CapctBookId As Integer
        Public Property Db_CapctBookId() As Integer
            Get
                Return Me.a_Db_CapctBookId
            End Get
            Set(ByVal value As Integer)
                Me.a_Db_CapctBookId = value
            End Set
        End Property


        Private a_Tab_tcBookId As Integer
        Public Property Tab_tcBookId() As Integer
            Get
                Return Me.a_Tab_tcBookId
            End Get
            Set(ByVal value As Integer)
                Me.a_Tab_tcBookId = value
            End Set
        End Property


        Private a_Tab_htBookId As Integer
        Public Property Tab_htBookId() As Integer
            Get
                Return Me.a_Tab_htBookId
            End Get
            Set(ByVal value As Integer)
                Me.a_Tab_htBookId = value
            End Set
        End Property


        Private a_TabConfBookId As Integer
        Public Property TabConfBookId() As Integer
            Get
                Return Me.a_TabConfBookId
            End Get
            Set(ByVal value As Integer)
                Me.a_TabConfBookId = value
            End Set
        End Property


        ''' <summary>
        ''' Adding another identifier means keeping three parts in step: a Field_ constant, a
        ''' backing field and its property.
        ''' </summary>
        Private a_FR240010BookId As Integer
        Public Property FR240010BookId() As Integer
            Get
                Return Me.a_FR240010BookId
            End Get
            Set(ByVal value As Integer)
                Me.a_FR240010BookId = value
            End Set
        End Property

#End Region

    End Class

End Namespace
