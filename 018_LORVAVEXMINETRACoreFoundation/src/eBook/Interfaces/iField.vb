Imports LORVAVEX.MINETRA.CoreFoundation.Common.EntityObjects

Namespace eBook.Interfaces
    ''' <summary>
    ''' Settings of one template field, shared by the template field entity and the detail grid
    ''' column, so code can read and write them without knowing which of the two it holds.
    ''' </summary>
    Public Interface iField
        Property AutomaticSpecialFunction As Boolean
        Property BaseField As Integer
        Property BindingBookName As String
        Property BindingField As String
        Property BindingTable As Integer
        Property CalculationOrder As Integer
        Property Coord_X As Integer
        Property Coord_Y As Integer
        Property DefaultValue As String
        Property Definitive As Boolean
        Property Description As String
        Property Documentation As String
        Property EnvironmentVariable As CLS_EnvironmentVariables.eVariable
        Property FieldType As String
        Property FilterField As String
        Property Formula As String
        Property HelpId As Integer
        Property HelpName As String
        Property Hide As Boolean
        Property ActualizaChecka As Boolean
        Property HourType As Boolean
        Property Id As Integer
        Property IsEmail As Boolean
        Property IsKeyField As Boolean
        Property IsMandatory As Boolean
        Property IsPassword As Boolean
        Property IsTotalizable As Boolean
        Property Length As Integer
        Property Letter As String
        Property LinkToBook As Integer
        Property LinkToBookName As String
        Property MultiLine As Boolean
        Property Multiple As Boolean
        Property PageIndex As Integer
        Property ParentField As String
        Property PasswordTable As Integer
        Property SectionType As Char
        Property SpecialFunction As String
        Property SpecialValidation As String
        Property TabIndex As Integer
        Property TemplateId As Integer
        Property Unique As Boolean
        Property Validation As String
        Property WebService As String
    End Interface
End Namespace
