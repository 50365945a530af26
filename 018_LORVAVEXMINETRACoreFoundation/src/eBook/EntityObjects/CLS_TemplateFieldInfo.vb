' Holds the definition of one template field, covering its type, page position and size, data
' binding, validation, formula and help settings. It exposes these through the iField interface
' plus a few properties that only the class itself carries. Most members are plain
' auto-properties. FieldType normalizes its text, and Length and Width keep their values in 16-bit
' fields. Two instances are equal when their FieldName values match, ignoring case.
Option Strict On
Option Explicit On
Option Infer Off

Imports LORVAVEX.MINETRA.CoreFoundation.eBook.Interfaces
Namespace eBook.EntityObjects

    Public Class CLS_TemplateFieldInfo
        Implements IEquatable(Of CLS_TemplateFieldInfo)
        Implements iField

        ''' <summary>
        ''' Starts empty rather than Nothing so the FieldType getter can call Trim before any value
        ''' has been assigned.
        ''' </summary>
        Private _fieldType As String = String.Empty
        ''' <summary>
        ''' Length and Width return 50 and 112 until they are set.
        ''' </summary>
        Private _length As Short = 50
        Private _width As Short = 112

#Region "iField Properties"
        Public Property Id As Integer Implements iField.Id
        Public Property Description As String = String.Empty Implements iField.Description
        Public Property SectionType As Char Implements iField.SectionType
        Public Property IsMandatory As Boolean Implements iField.IsMandatory
        Public Property HelpId As Integer Implements iField.HelpId
        Public Property HelpName As String Implements iField.HelpName
        Public Property ParentField As String = String.Empty Implements iField.ParentField
        Public Property FilterField As String = String.Empty Implements iField.FilterField
        Public Property BindingTable As Integer Implements iField.BindingTable
        Public Property BindingBookName As String Implements iField.BindingBookName
        Public Property BindingField As String = String.Empty Implements iField.BindingField
        Public Property IsKeyField As Boolean Implements iField.IsKeyField
        Public Property TemplateId As Integer Implements iField.TemplateId

        ''' <summary>
        ''' Both accessors trim and upper-case the text, so setting " text " stores and returns
        ''' "TEXT". The setter calls Trim on the incoming value, so it must not be Nothing.
        ''' </summary>
        Public Property FieldType As String Implements iField.FieldType
            Get
                Return _fieldType.Trim().ToUpper()
            End Get
            Set(value As String)
                _fieldType = value.Trim().ToUpper()
            End Set
        End Property

        Public Property Hide As Boolean Implements iField.Hide
        Public Property ActualizaChecka As Boolean Implements iField.ActualizaChecka
        Public Property IsPassword As Boolean Implements iField.IsPassword
        Public Property PasswordTable As Integer Implements iField.PasswordTable

        ''' <summary>
        ''' The Integer passed in is narrowed to Short by CShort. Any value outside -32,768 to
        ''' 32,767, such as 40000, raises OverflowException and leaves the previous length in place.
        ''' </summary>
        Public Property Length As Integer Implements iField.Length
            Get
                Return _length
            End Get
            Set(value As Integer)
                _length = CShort(value)
            End Set
        End Property

        Public Property Validation As String = String.Empty Implements iField.Validation
        Public Property TabIndex As Integer Implements iField.TabIndex
        Public Property BaseField As Integer Implements iField.BaseField
        Public Property WebService As String = String.Empty Implements iField.WebService
        Public Property Unique As Boolean Implements iField.Unique
        Public Property Multiple As Boolean Implements iField.Multiple
        Public Property Formula As String = String.Empty Implements iField.Formula
        Public Property Letter As String = String.Empty Implements iField.Letter
        Public Property CalculationOrder As Integer Implements iField.CalculationOrder
        ''' <summary>
        ''' This property, FieldName, View, Width, DisplayFormat and the two function parameter
        ''' properties are not mapped to iField, so code that holds only the interface cannot reach
        ''' them.
        ''' </summary>
        Public Property [ReadOnly] As Boolean
        Public Property Definitive As Boolean Implements iField.Definitive
        Public Property FieldName As String = String.Empty
        Public Property Documentation As String = String.Empty Implements iField.Documentation
        Public Property SpecialValidation As String = String.Empty Implements iField.SpecialValidation
        Public Property SpecialFunction As String = String.Empty Implements iField.SpecialFunction
        Public Property AutomaticSpecialFunction As Boolean Implements iField.AutomaticSpecialFunction
        Public Property LinkToBook As Integer Implements iField.LinkToBook
        Public Property LinkToBookName As String Implements iField.LinkToBookName
        Public Property View As Integer
        Public Property DefaultValue As String = String.Empty Implements iField.DefaultValue
        Public Property HourType As Boolean Implements iField.HourType
        Public Property PageIndex As Integer Implements iField.PageIndex
        Public Property Coord_X As Integer Implements iField.Coord_X
        Public Property Coord_Y As Integer Implements iField.Coord_Y

        ''' <summary>
        ''' Uses the same Short narrowing as Length, so out-of-range widths throw instead of being
        ''' stored.
        ''' </summary>
        Public Property Width As Integer
            Get
                Return _width
            End Get
            Set(value As Integer)
                _width = CShort(value)
            End Set
        End Property

        Public Property IsTotalizable As Boolean Implements iField.IsTotalizable
        Public Property MultiLine As Boolean Implements iField.MultiLine
        Public Property IsEmail As Boolean Implements iField.IsEmail
        Public Property EnvironmentVariable As Common.EntityObjects.CLS_EnvironmentVariables.eVariable Implements iField.EnvironmentVariable
        Public Property DisplayFormat As String = String.Empty
        Public Property FunctionInParameters As String = String.Empty
        Public Property FunctionOutParameters As String = String.Empty

#End Region

        ''' <summary>
        ''' Equality depends only on FieldName, and every other property is ignored. Two fields that
        ''' differ in type or position but share a name, regardless of case, compare as equal.
        ''' </summary>
        Public Overloads Function Equals(other As CLS_TemplateFieldInfo) As Boolean Implements IEquatable(Of CLS_TemplateFieldInfo).Equals
            ' This is the shortcut for when both instances hold the very same string object for
            ' FieldName. A Nothing other always falls through to the next check and returns False.
            If other IsNot Nothing AndAlso Me.FieldName Is other.FieldName Then Return True
            If Me Is Nothing OrElse other Is Nothing Then Return False

            ' Passing True makes the comparison ignore case. For example, "Amount" against
            ' "AMOUNT" returns 0, so the result is True.
            Return String.Compare(Me.FieldName, other.FieldName, True) = 0
        End Function
    End Class
End Namespace
