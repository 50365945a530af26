' Holds one module variable's row (module, variable name, description, data type, creation date
' and mode) in plain get/set properties with no checks, while FieldName pairs each property with
' its column name. The System.ComponentModel attributes tell a property grid how to show and label
' each property.
Imports System.ComponentModel

Namespace Estuder.EntityObjects
Public Class CLS_ModuleVariablesInfo
    ''' <summary>
    ''' Clase que contiene los nombre de los campos de la tabla Listas
    ''' </summary>
    Public Class FieldName
        ''' <summary>
        ''' Each constant is the column paired with the property of the same name, for example
        ''' VariableName with VAR_NAME.
        ''' </summary>
        Public Const ModuleName As String = "MODULE_NAME"
        Public Const VariableName As String = "VAR_NAME"
        Public Const Description As String = "VAR_DESC"
        Public Const Type As String = "VAR_TYPE"
        Public Const CreateDate As String = "CREATE_DATE"
        Public Const Mode As String = "VAR_MODE"
    End Class


    ''' <summary>
    ''' No initializers, so the strings start as Nothing and mCreateDate as Date.MinValue until a
    ''' setter runs.
    ''' </summary>
    Private mModuleName As String
    Private mVariableName As String
    Private mDescription As String
    Private mType As String
    Private mCreateDate As Date
    Private mMode As String

    ''' <summary>
    ''' Category groups the property in a property grid, DisplayName gives its label,
    ''' Browsable(True) shows it and ReadOnly(False) leaves it editable; the same set repeats below
    ''' in other orders, which attributes ignore.
    ''' </summary>
    <Category("Datos"), Description("Indica el nombre del modulo de minetra."), DesignOnly(False), Bindable(False), [ReadOnly](False), Browsable(True), DisplayName("Nombre del Modulo")> _
    Public Property ModuleName() As String
        Get
            Return mModuleName
        End Get
        Set(ByVal Value As String)
            mModuleName = Value
        End Set
    End Property
    <[ReadOnly](False), DisplayName("Nombre de Variable"), Browsable(True), Bindable(False), DesignOnly(False), Description("Indica el nombre de la variable para minetra."), Category("Datos")> _
    Public Property VariableName() As String
        Get
            Return mVariableName
        End Get
        Set(ByVal Value As String)
            mVariableName = Value
        End Set
    End Property
    <Browsable(True), Category("Datos"), Description("Indica la descripcion de la variable."), DesignOnly(False), DisplayName("Descripcion"), Bindable(False), [ReadOnly](False)> _
    Public Property Description() As String
        Get
            Return mDescription
        End Get
        Set(ByVal Value As String)
            mDescription = Value
        End Set
    End Property

    ''' <summary>
    ''' The data type is kept as free text; nothing checks it against a list of types.
    ''' </summary>
    <Category("Datos"), Browsable(True), [ReadOnly](False), Description("Indica el tipo de dato de la variable de minetra."), DisplayName("Tipo de dato"), DesignOnly(False), Bindable(False)> _
    Public Property Type() As String
        Get
            Return mType
        End Get
        Set(ByVal Value As String)
            mType = Value
        End Set
    End Property

    ''' <summary>
    ''' Only this property sits in the "Fecha" category, so a grid grouped by category lists it
    ''' apart from the "Datos" ones.
    ''' </summary>
    <[ReadOnly](False), Browsable(True), Description("indica la fecha de creacion del regitro."), DisplayName("Fecha de creacion"), Category("Fecha"), DesignOnly(False), Bindable(False)> _
    Public Property CreateDate() As Date
        Get
            Return mCreateDate
        End Get
        Set(ByVal Value As Date)
            mCreateDate = Value
        End Set
    End Property

    ''' <summary>
    ''' Mode is a free string; nothing limits it to input or output values.
    ''' </summary>
    <Description("Indica si l a variable es de entrada o salida"), DisplayName("Modalidad"), Category("Datos"), Bindable(False), [ReadOnly](False), DesignOnly(False), Browsable(True)> _
    Public Property Mode() As String
        Get
            Return mMode
        End Get
        Set(ByVal Value As String)
            mMode = Value
        End Set
    End Property

End Class
End Namespace
