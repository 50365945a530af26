' Describes the "Operaciones con Derivados" eBook book in memory, without touching any database.
' GetTemplateFieldCollection builds four fields: two hidden text fields and two visible date
' fields. GetBookStructure wraps them, together with a hidden module book definition and the
' version string, into a CLS_BookStructure. The book name is held both in a shared property and in
' a private field, and only the field feeds the structure.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects


Namespace BusinessLayer
    Public Class CLS_OperacionesConDerivadosBAL

        ''' <summary>
        ''' Copied onto the template's Version in GetBookStructure.
        ''' </summary>
        Private _version As String = "3.5.7.1"
        ''' <summary>
        ''' Holds the same text as the shared BookName, but GetBookStructure reads this field, so
        ''' the two must be changed together.
        ''' </summary>
        Private _bookName As String = "Operaciones con Derivados"


        Public Shared ReadOnly Property BookName As String
            Get
                Return "Operaciones con Derivados"
            End Get
        End Property

        Public Sub New()

        End Sub

        Public Function GetTemplateFieldCollection() As CLS_Template_Field_Collection
            Dim Collection As New CLS_Template_Field_Collection
            ' This first instance is replaced on the next assignment before it is ever added.
            Dim Field1 As New CLS_Template_Fields

            ' The two hidden fields sit at X=1050, away from the visible ones at X=99. TabIndex
            ' steps by 4 (0, 4, 8, 12).
            Field1 = New CLS_Template_Fields() With {.Coord_X = 1050, .Coord_Y = 14, .Description = "secuencia", .FieldName = "secuencia", .FieldType = "System.String", .Hide = True, .Length = 50, .SectionType = "E", .Read_Only = False, .TabIndex = 0, .Width = 112}
            Collection.Add(Field1)
            Field1 = New CLS_Template_Fields() With {.Coord_X = 1050, .Coord_Y = 38, .Description = "Tipo de operación", .FieldName = "tipo_operacion", .FieldType = "System.String", .Hide = True, .Length = 50, .Letter = "ABC", .SectionType = "E", .Read_Only = False, .TabIndex = 4, .Width = 112}
            Collection.Add(Field1)
            ' The two date fields are typed System.DateTime and shown with the "Fecha" display
            ' format.
            Field1 = New CLS_Template_Fields() With {.Coord_X = 99, .Coord_Y = 45, .Description = "fecha", .FieldName = "fecha", .FieldType = "System.DateTime", .Documentation = "Fecha del forward", .Hide = False, .Length = 50, .Letter = "ABC", .SectionType = "E", .Read_Only = False, .TabIndex = 8, .Width = 112, .DisplayFormat = "Fecha"}
            Collection.Add(Field1)
            Field1 = New CLS_Template_Fields() With {.Coord_X = 99, .Coord_Y = 69, .Description = "fecha_propuesta", .FieldName = "fecha_propuesta", .FieldType = "System.DateTime", .Documentation = "Fecha de propuesta", .Hide = False, .Length = 50, .Letter = String.Empty, .SectionType = "E", .Read_Only = False, .TabIndex = 12, .Width = 112, .DisplayFormat = "Fecha"}
            Collection.Add(Field1)

            Return Collection
        End Function

        Public Function GetBookStructure(ByVal assamblyName As String) As CLS_BookStructure
            Dim BDStructure As CLS_BookStructure = Nothing

            Try
                ' The book is hidden and marked as a module book. Its header table name and its
                ' name both come from _bookName.
                Dim oBook As New CLS_BookInfo With {.ActualFolio = 1, .InitialFolio = 1, .LastUser = LORVAVEX.EVRERA.GLOBAL.gUsuario.Login, .Status = CLS_BookInfo.eStatus.Hidden}
                oBook.Description = ""
                oBook.HeaderTableName = _bookName
                oBook.IsForModule = True
                oBook.Name = _bookName

                Dim oTemplateInfo As New CLS_Template() With {.Description = _bookName, .Fields = GetTemplateFieldCollection(), .Version = _version}
                ' The literal "@usuario<?" is passed unchanged as the third constructor argument.
                BDStructure = New CLS_BookStructure(assamblyName, oBook, "@usuario<?", oTemplateInfo)

            Catch ex As Exception
                ' The original exception is kept as the inner exception and its message is
                ' appended after the prefix.
                Throw New Exception(String.Format("Al obtener la estructura del libro: {0}", ex.Message), ex)
            End Try
            ' An exception is always thrown again, so this returns the built structure rather than
            ' its Nothing default.
            Return BDStructure
        End Function

    End Class
End Namespace
