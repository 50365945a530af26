' Extends a DevExpress grid column so that each column of a detail grid also carries the field
' metadata that iField describes. Every member is an auto-implemented property with no logic, so
' values are only stored and returned, and filling or reading them happens elsewhere. Most
' properties satisfy iField members. Five are declared without an Implements clause and share
' their names with members the base column already has.
Imports DevExpress.XtraGrid.Columns
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.Interfaces
Imports LORVAVEX.MINETRA.CoreFoundation.Common.EntityObjects

Namespace eBook.Controls

    ''' <summary>
    ''' Implementing iField lets an instance go wherever field definitions are expected, while
    ''' inheriting GridColumn lets the same object sit in a grid view's Columns collection.
    ''' </summary>
    Public Class CLS_DetailGridColumn
        Inherits GridColumn
        Implements iField

#Region "Properties"
        Public Property AutomaticSpecialFunction As Boolean Implements iField.AutomaticSpecialFunction
        Public Property BaseField As Integer Implements iField.BaseField
        Public Property BindingBookName As String Implements iField.BindingBookName
        Public Property BindingField As String Implements iField.BindingField
        Public Property BindingTable As Integer Implements iField.BindingTable
        Public Property CalculationOrder As Integer Implements iField.CalculationOrder
        Public Property Coord_X As Integer Implements iField.Coord_X
        Public Property Coord_Y As Integer Implements iField.Coord_Y
        Public Property DefaultValue As String Implements iField.DefaultValue
        Public Property Definitive As Boolean Implements iField.Definitive
        Public Property Description As String Implements iField.Description
        ''' <summary>
        ''' With no Shadows or Overrides, this String hides the inherited DisplayFormat only when
        ''' the column is referenced as CLS_DetailGridColumn. Through a GridColumn reference the
        ''' base member is used, so setting this does not change how the grid formats values.
        ''' </summary>
        Public Property DisplayFormat As String
        Public Property Documentation As String Implements iField.Documentation
        Public Property EnvironmentVariable As CLS_EnvironmentVariables.eVariable Implements iField.EnvironmentVariable
        ''' <summary>
        ''' The same hiding rule applies here. The grid binds data through the inherited FieldName,
        ''' so code that reaches the column as GridColumn does not see this value.
        ''' </summary>
        Public Property FieldName As String
        Public Property FieldType As String Implements iField.FieldType
        Public Property FilterField As String Implements iField.FilterField
        Public Property Formula As String Implements iField.Formula
        Public Property HelpId As Integer Implements iField.HelpId
        Public Property HelpName As String Implements iField.HelpName
        Public Property Hide As Boolean Implements iField.Hide
        Public Property ActualizaChecka As Boolean Implements iField.ActualizaChecka
        Public Property HourType As Boolean Implements iField.HourType
        Public Property Id As Integer Implements iField.Id
        Public Property IsEmail As Boolean Implements iField.IsEmail
        Public Property IsKeyField As Boolean Implements iField.IsKeyField
        Public Property IsMandatory As Boolean Implements iField.IsMandatory
        Public Property IsPassword As Boolean Implements iField.IsPassword
        Public Property IsTotalizable As Boolean Implements iField.IsTotalizable
        Public Property Length As Integer Implements iField.Length
        Public Property Letter As String Implements iField.Letter
        Public Property LinkToBook As Integer Implements iField.LinkToBook
        Public Property LinkToBookName As String Implements iField.LinkToBookName
        Public Property MultiLine As Boolean Implements iField.MultiLine
        Public Property Multiple As Boolean Implements iField.Multiple
        Public Property PageIndex As Integer Implements iField.PageIndex
        Public Property ParentField As String Implements iField.ParentField
        Public Property PasswordTable As Integer Implements iField.PasswordTable
        ''' <summary>
        ''' The brackets are needed because ReadOnly is a Visual Basic keyword. This property hides
        ''' the base column's member in the same way and is not part of iField.
        ''' </summary>
        Public Property [ReadOnly] As Boolean
        Public Property SectionType As Char Implements iField.SectionType
        Public Property SpecialFunction As String Implements iField.SpecialFunction
        Public Property SpecialValidation As String Implements iField.SpecialValidation
        Public Property TabIndex As Integer Implements iField.TabIndex
        Public Property TemplateId As Integer Implements iField.TemplateId
        Public Property Unique As Boolean Implements iField.Unique
        Public Property Validation As String Implements iField.Validation
        ''' <summary>
        ''' This is a plain Integer that hides the inherited View member. It does not refer to the
        ''' grid view that owns the column.
        ''' </summary>
        Public Property View As Integer
        Public Property WebService As String Implements iField.WebService
        ''' <summary>
        ''' This hides the base column's width in the same way, so assigning it through this type
        ''' leaves the displayed column width unchanged.
        ''' </summary>
        Public Property Width As Integer
#End Region

    End Class
End Namespace
