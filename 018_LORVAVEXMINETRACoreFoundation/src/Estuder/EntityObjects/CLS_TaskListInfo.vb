' Describes one task list as a plain data object. The outer class carries the values through
' auto-properties. The nested FieldName class supplies matching column-name strings, so code that
' reads or writes stored rows can address each value without hard-coding it. No member validates
' or converts anything; each value stays in its property until a caller reads it.
Imports System.ComponentModel

Namespace Estuder.EntityObjects

    Public Class CLS_TaskListInfo

#Region "Class Definitions"
        ''' <summary>
        ''' Column names do not always equal property names: Id maps to "TaskList_Id", Name to
        ''' "TaskList_Name", CreationDate to "Create_Date" and IsSilenceMode to "Silence_Mode".
        ''' Renaming a property therefore leaves the stored column unchanged, and the other way
        ''' round.
        ''' </summary>
        Public Class FieldName

            Public Const Id As String = "TaskList_Id"
            Public Const Code As String = "Code"
            Public Const Name As String = "TaskList_Name"
            Public Const Description As String = "Description"
            Public Const EnabledStatus As String = "Enabled_Status"
            Public Const CreationDate As String = "Create_Date"
            Public Const CreationUser As String = "Create_User"
            Public Const CurrentStep As String = "Current_Step"
            Public Const IsSilenceMode As String = "Silence_Mode"


        End Class

#End Region


        ''' <summary>
        ''' ReadOnly(True) only tells designers such as a PropertyGrid to show the value as
        ''' non-editable. The auto-property still has a public setter, so code can assign it. Id
        ''' reads 0 until set.
        ''' </summary>
        <[ReadOnly](True),
       Browsable(True),
       Bindable(True),
       DisplayName("Id"),
       Category("Data"),
       DesignOnly(False),
       Description("Indica el id de la lista de tareas")>
        Public Property Id() As Integer

        ''' <summary>
        ''' Code, Name, Description and CreationUser start as String.Empty rather than Nothing, so a
        ''' fresh instance can be bound or concatenated without null checks.
        ''' </summary>
        <[ReadOnly](True),
        Browsable(True),
        Bindable(True),
        DisplayName("Clave"),
        Category("Data"),
         Description("Indica la clave de la tarea"),
        DesignOnly(False)>
        Public Property Code() As String = String.Empty

        <[ReadOnly](True),
        Browsable(True),
        Bindable(True),
        DisplayName("Nombre"),
        Category("Data"),
         Description("Indica el nombre de la lista de tareas"),
        DesignOnly(False)>
        Public Property Name() As String = String.Empty

        <[ReadOnly](True),
        Browsable(True),
        Bindable(True),
        DisplayName("Descripcion"),
        Category("Data"),
         Description("Indica la descripción de la lista de tareas"),
        DesignOnly(False)>
        Public Property Description() As String = String.Empty

        <[ReadOnly](True),
        Browsable(True),
        Bindable(True),
        DisplayName("Activa"),
        Category("Data"),
         Description("Indica si la lista está habilitada o deshabilitada"),
        DesignOnly(False)>
        Public Property EnabledStatus() As Boolean

        ''' <summary>
        ''' With no initializer, CreationDate holds DateTime.MinValue until assigned.
        ''' </summary>
        <[ReadOnly](True),
        Browsable(True),
        Bindable(True),
        DisplayName("FechaCreacion"),
        Category("Data"),
         Description("Indica la fecha de creación de la lista de tareas"),
        DesignOnly(False)>
        Public Property CreationDate() As DateTime

        <[ReadOnly](True),
        Browsable(True),
        Bindable(True),
        DisplayName("UsuarioCreacion"),
        Category("Data"),
         Description("Indica el usuario que creó la lista de tareas"),
        DesignOnly(False)>
        Public Property CreationUser() As String = String.Empty

        <[ReadOnly](True),
        Browsable(True),
        Bindable(True),
        DisplayName("PasoActual"),
        Category("Data"),
         Description("Indica el paso en el cual se encuentra la ejecución de la lista de tareas"),
        DesignOnly(False)>
        Public Property CurrentStep() As Integer

        <[ReadOnly](True),
        Browsable(True),
        Bindable(True),
        DisplayName("ModoSilecionso"),
        Category("Data"),
         Description("Indica si la lista de tareas debe ejecutarse sin la pantalla de interacción con el usuario."),
        DesignOnly(False)>
        Public Property IsSilenceMode() As Boolean = False

    End Class
End Namespace
