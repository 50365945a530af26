Namespace Estuder.EntityObjects

''' <summary>
''' Represanta un renglon de la tabla RibbonConfiguration
''' </summary>
Public Class CLS_RibbonConfigurationInfo


    ''' <summary>
    '''  Representa las constantes con los que se define 
    ''' </summary>
    Public Class FieldName
        ''' <summary>
        ''' Each constant equals its property name except Description, whose property is spelled
        ''' Descripcion. That column has to be matched through this constant.
        ''' </summary>
        Public Const Id As String = "Id"
        Public Const ParentId As String = "ParentId"
        Public Const Description As String = "Description"
        Public Const MenuOptionId As String = "MenuOptionId"
        Public Const Order As String = "Order"
        ''' <summary>
        ''' ItemType and ProgramCode are stored on this row itself. Nothing here keeps them in step
        ''' with the option that MenuOptionId refers to.
        ''' </summary>
        Public Const ItemType As String = "ItemType"
        Public Const ProgramCode As String = "ProgramCode"
    End Class

    ''' <summary>The kinds of ribbon element (ItemType): a page holds groups, a group holds elements.</summary>
    Public Enum TipoElemento
        Pagina = 0
        Grupo = 1
        Elemento = 2
    End Enum

    ''' <summary>
    ''' None of these fields has an initializer. The integers start at 0, and mDescripcion and
    ''' mProgramCode start as Nothing until a row is loaded.
    ''' </summary>
    Private mId As Integer
    Private mParentId As Integer
    Private mDescripcion As String
    Private mMenuOptionId As Integer
    Private mOrder As Integer
    Private mItemType As Integer
    Private mProgramCode As String

    ''' <summary>
    '''  devuelve el identificador del row
    ''' </summary>
    Public Property Id() As Integer
        Get
            Return mId
        End Get
        Set(ByVal Value As Integer)
            mId = Value
        End Set
    End Property

    ''' <summary>
    ''' Devuelve el identificador del elemento padre
    ''' </summary>
    Public Property ParentId() As Integer
        Get
            Return mParentId
        End Get
        Set(ByVal Value As Integer)
            mParentId = Value
        End Set
    End Property

    ''' <summary>
    ''' La descripcion del elemento
    ''' </summary>
    Public Property Descripcion() As String
        Get
            Return mDescripcion
        End Get
        Set(ByVal Value As String)
            mDescripcion = Value
        End Set
    End Property

    ''' <summary>
    ''' El identificador de la opcion del menu a la cual hace referencia
    ''' </summary>
    Public Property MenuOptionId() As Integer
        Get
            Return mMenuOptionId
        End Get
        Set(ByVal Value As Integer)
            mMenuOptionId = Value
        End Set
    End Property

    ''' <summary>
    ''' Devuelve el orden del registro dentro de su elemento padre
    ''' </summary>
    Public Property Order() As Integer
        Get
            Return mOrder
        End Get
        Set(ByVal Value As Integer)
            mOrder = Value
        End Set
    End Property

    ''' <summary>
    ''' El tipo de opcion del menu
    ''' </summary>
    Public Property ItemType() As Integer
        Get
            Return mItemType
        End Get
        Set(ByVal Value As Integer)
            mItemType = Value
        End Set
    End Property

    ''' <summary>
    ''' Regresa el Codigo de programacion ejecutado al dar click en ese elemento.
    ''' </summary>
    Public Property ProgramCode() As String
        Get
            Return mProgramCode
        End Get
        Set(ByVal Value As String)
            mProgramCode = Value
        End Set
    End Property

End Class
End Namespace
