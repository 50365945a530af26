Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace BusinessLayer

    ''' <summary>
    ''' The book structure of a CancelaNET book: its name, its template and the template's fields,
    ''' each given as name, eBook field type (TEXTO, FECHA, NUMERO, CHECK) and length; "D" fields are
    ''' rows of the detail section.
    ''' </summary>
    Friend Module CLS_BookFields

        Public Function GetBookStructure(ByVal AssemblyName As String, ByVal BookName As String, ByVal TemplateVersion As String, ByVal ParamArray Fields As String()()) As CLS_BookStructure
            Dim BookInfo As New CLS_BookInfo With {.Name = BookName, .Description = BookName, .Status = CLS_BookInfo.eStatus.Active}
            Dim Template As New CLS_Template With {.Version = TemplateVersion, .Description = BookName, .Fields = New CLS_Template_Field_Collection}
            For i As Integer = 0 To Fields.Length - 1
                Template.Fields.Add(New CLS_Template_Fields With {
                    .SectionType = If(Fields(i).Length > 3, Fields(i)(3), "E"), .FieldType = Fields(i)(1), .FieldName = Fields(i)(0),
                    .Description = Fields(i)(0), .Length = CInt(Fields(i)(2)), .Coord_X = 5, .Coord_Y = 5 + i * 21, .Width = 112, .TabIndex = i})
            Next
            Return New CLS_BookStructure(AssemblyName, BookInfo, "Universo", Template)
        End Function

    End Module

End Namespace
