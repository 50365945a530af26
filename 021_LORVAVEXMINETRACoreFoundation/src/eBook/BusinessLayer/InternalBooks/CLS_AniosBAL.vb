Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace eBook.BusinessLayer.InternalBooks
    ''' <summary>
    ''' The years book (NumeroAnio, ClaveAnio, DescripcionAnio), a built-in book that the project check makes
    ''' (its template takes the book's name, which the year filters look the template up by).
    ''' </summary>
    Public Class CLS_AniosBAL : Inherits CLS_InternalBook
        Public Overrides ReadOnly Property BookName As String = "Anios"

        Public Overrides ReadOnly Property BookDescription As String
            Get
                Return BookName
            End Get
        End Property

        Public Overrides Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
            Return YearMonthHelp.Fields({"NumeroAnio", m_FDInteger}, {"ClaveAnio", m_FDString}, {"DescripcionAnio", m_FDString})
        End Function

        ''' <summary>
        ''' The help that lists the years book (AYUDA-Anios), made on first use over the book's table the
        ''' way AuditaNET's GetOrCreateHelpAnios makes it; 0 while the book has no table.
        ''' </summary>
        Public Shared Function GetHelp_Anios() As Integer
            Return YearMonthHelp.GetOrCreate(New CLS_AniosBAL().BookName, "AYUDA-Anios", "NumeroAnio", Nothing)
        End Function
    End Class

    ''' <summary>The months book (NumeroMes, NombreMes), built in as the years book.</summary>
    Public Class CLS_MesesBAL : Inherits CLS_InternalBook
        Public Overrides ReadOnly Property BookName As String = "Meses"

        Public Overrides ReadOnly Property BookDescription As String
            Get
                Return BookName
            End Get
        End Property

        Public Overrides Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
            Return YearMonthHelp.Fields({"NumeroMes", m_FDInteger}, {"NombreMes", m_FDString})
        End Function

        ''' <summary>The help that lists the months book (AYUDA-Meses), as GetHelp_Anios for the years.</summary>
        Public Shared Function GetHelp_Meses() As Integer
            Return YearMonthHelp.GetOrCreate(New CLS_MesesBAL().BookName, "AYUDA-Meses", "NumeroMes", "NombreMes")
        End Function
    End Class

    Friend Module YearMonthHelp
        ''' <summary>The header fields (name and type) of the years or months book, one under the other.</summary>
        Friend Function Fields(ParamArray NameAndType As String()()) As CLS_Template_Field_Collection
            Dim Result As New CLS_Template_Field_Collection
            For i As Integer = 0 To NameAndType.Length - 1
                Result.Add(New CLS_Template_Fields With {.FieldName = NameAndType(i)(0), .Description = NameAndType(i)(0), .FieldType = NameAndType(i)(1), .Length = 50,
                           .Letter = String.Empty, .SectionType = "E"c, .Coord_X = 5, .Coord_Y = 5 + 20 * i, .TabIndex = 4 * i})
            Next
            Return Result
        End Function

        ''' <summary>The help with this description, or a new one over the book's header table whose code
        ''' is AF4- and the book's id.</summary>
        Friend Function GetOrCreate(BookName As String, Description As String, Field1 As String, Field2 As String) As Integer
            Dim maestra As New eBOOK.DataLayer.CLS_MAESTRA()
            Dim tableName As String = maestra.GetHeaderTableName(BookName)
            If String.IsNullOrEmpty(tableName) Then Return 0
            Dim help As New CLS_HELP()
            Dim search As New CLS_TabEstInfo With {.Description = Description}
            Dim found As List(Of CLS_TabEstInfo) = help.FindBy(search)
            If found IsNot Nothing AndAlso found.Count > 0 Then Return found(0).Id
            search.Field1 = Field1
            search.Header1 = Field1
            If Field2 IsNot Nothing Then
                search.Field2 = Field2
                search.Header2 = Field2
            End If
            search.Code = String.Format("AF4-{0}", maestra.GetBookIdbyTableName(tableName))
            search.TableName = tableName
            Return help.Insert(search)
        End Function
    End Module
End Namespace
