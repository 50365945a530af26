Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.EVRERA.DataAccess
Imports System.Data.SqlClient


Namespace eBook.BusinessLayer.InternalBooks

    ''' <summary>
    ''' Field layout of the Position internal book: fixed identity values plus a
    ''' GetTemplateFieldStruct method that returns four hard-coded entries. It follows the same
    ''' pattern as the other template-only books in this set.
    ''' </summary>
    Public Class CLS_Position
        Inherits CLS_InternalBook
        Implements IInternalBook


        ''' <summary>
        ''' Both this constant and FixedHeaderTable report True as independent literals, so a change
        ''' to one is not reflected in the other.
        ''' </summary>
        Public Const m_FixedTableName As Boolean = True

        ''' <summary>
        ''' Fixed key for this book, returned as a literal on every call.
        ''' </summary>
        Public ReadOnly Property BookName() As String Implements IInternalBook.BookName
            Get
                Return "Position"
            End Get
        End Property


        Public ReadOnly Property BookDescription() As String Implements IInternalBook.BookDescription
            Get
                Return "Puestos"
            End Get
        End Property

        ''' <summary>
        ''' Same literal version string as the other books in this set.
        ''' </summary>
        Public ReadOnly Property Version() As String Implements IInternalBook.Version
            Get
                Return "4.2.8.1"
            End Get
        End Property

        Public ReadOnly Property FixedHeaderTable() As Boolean Implements IInternalBook.FixedHeaderTable
            Get
                Return True
            End Get
        End Property
 

        ''' <summary>
        ''' Creates a new collection per call with four entries in screen order. X is fixed at 5, Y
        ''' = 5 + 20 × n and TabIndex = 4 × n for n = 0 to 3, so the last entry sits at Y 65 with
        ''' tab index 12. Every entry is mandatory, read-only, length 50, section "E" and has an
        ''' empty Letter.
        ''' </summary>
        Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements IInternalBook.GetTemplateFieldStruct
            Dim Field As CLS_Template_Fields
            Dim Campos As CLS_Template_Field_Collection = Nothing
            Try
                Campos = New CLS_Template_Field_Collection
                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 5
                    .Coord_Y = 5
                    .Description = "Cdigo"
                    ' FieldName values here are lower-case identifiers, while Description holds
                    ' the display labels, so the two must not be assumed equal.
                    .FieldName = "position_id"
                    .FieldType = "ID"
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 0
                    Campos.Add(Field)

                End With

                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 5
                    .Coord_Y = 25
                    .Description = "Nombre Corto"
                    .FieldName = "short_description"
                    .FieldType = "ALFA"
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 4
                    Campos.Add(Field)

                End With

                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 5
                    .Coord_Y = 45
                    .Description = "Position Group"
                    .FieldName = "position_group_id"
                    ' Typed ALFA even though the name ends in _id; the first entry is the only one
                    ' typed ID.
                    .FieldType = "ALFA"
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 8
                    Campos.Add(Field)

                End With

                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 5
                    .Coord_Y = 65
                    .Description = "Cargo"
                    .FieldName = "Cargo"
                    .FieldType = "ALFA"
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 12
                    Campos.Add(Field)

                End With
                Return Campos
            Catch ex As Exception
                ' Failures are logged to the console, prefixed with the book name, and rethrown,
                ' so no partial collection is returned.
                Console.WriteLine("Position " & ex.Message)
                Throw ex
            End Try
        End Function

    End Class

 
End Namespace
