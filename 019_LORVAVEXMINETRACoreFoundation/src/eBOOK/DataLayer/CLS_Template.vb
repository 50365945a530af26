Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace eBOOK.DataLayer
    ''' <summary>
    ''' A book template (table TEMPLATE_DOC of the book database): its name, the book it belongs
    ''' to, its kind and version. Its fields are kept by CLS_DOC_GRL01, CLS_Doc_Num03 and
    ''' CLS_DOC_CVE02.
    ''' </summary>
    Public Class CLS_Template
        Public Const TableName As String = "TEMPLATE_DOC"

        Public Property ConnectionString As String = PROCNASA.GLOBAL.CONFIG?.SystemConnectionString

        Public Property Cve_Doc As Integer
        Public Property Desc_Doc As String = String.Empty
        Public Property Cve_Bloq As Integer
        Public Property Common_Template As Integer
        Public Property PlantillaPadre As Integer
        Public Property Alto_Pnlenc As Integer
        Public Property Estatus As Char = "0"c
        Public Property Ult_Acc As Date = Today
        Public Property Ult_Pasw As String = String.Empty
        Public Property Tipo_Doc As CLS_TemplateInfo.eType
        Public Property Version As String = String.Empty

        Public Sub New()
        End Sub

        ''' <summary>Loads the template with this Id.</summary>
        Public Sub New(ByVal Id As Integer)
            Load(GetTable(ConnectionString, String.Format("SELECT * FROM [{0}] WHERE [Cve_Doc] = @p0", TableName), Id))
        End Sub

        ''' <summary>Loads the template with this Id from the database of the connection string.</summary>
        Public Sub New(ByVal Id As Integer, ByVal ConnectionString As String)
            Me.ConnectionString = ConnectionString
            Load(GetTable(ConnectionString, String.Format("SELECT * FROM [{0}] WHERE [Cve_Doc] = @p0", TableName), Id))
        End Sub

        ''' <summary>Loads the template with this name.</summary>
        Public Sub New(ByVal Description As String)
            Load(GetTable(ConnectionString, String.Format("SELECT * FROM [{0}] WHERE [Desc_Doc] = @p0", TableName), Description))
        End Sub

        Private Sub Load(ByVal Table As DataTable)
            If Table.Rows.Count > 0 Then Fill(Me, Table.Rows(0))
        End Sub

        ''' <summary>Insert on the object's own connection.</summary>
        Public Function Insert() As Integer
            Return Insert(ConnectionString)
        End Function

        Public Function Insert(ByVal ConnString As String) As Integer
            Cve_Doc = InsertEntity(ConnString, TableName, Me, "Cve_Doc")
            Return Cve_Doc
        End Function

        ''' <summary>Update on the object's own connection.</summary>
        Public Function Update() As Integer
            Return Update(ConnectionString)
        End Function

        Public Function Update(ByVal ConnString As String) As Integer
            Return UpdateEntity(ConnString, TableName, Me, "Cve_Doc")
        End Function

        ''' <summary>Marks the template inactive.</summary>
        Public Function DeleteLogic() As Boolean
            Estatus = "1"c
            Return Execute(ConnectionString, String.Format("UPDATE [{0}] SET [Estatus] = '1' WHERE [Cve_Doc] = @p0", TableName), Cve_Doc) > 0
        End Function

        ''' <summary>Stores the template's fields.</summary>
        Public Sub VerifyTemplateFields(ByVal ConnString As String, ByVal Fields As eBook.BusinessLayer.CLS_Template_Fields())
            VerifyTemplateFields(ConnString, Fields, False)
        End Sub

        Public Sub VerifyTemplateFields(ByVal ConnString As String, ByVal Fields As eBook.BusinessLayer.CLS_Template_Fields(), ByVal byCheckaModule As Boolean)
            If Fields Is Nothing Then Exit Sub
            ' A field given no type is text, the engine's default type (as CheckFieldType gives it); a number
            ' field given no letter takes the next after the last of the template and of these fields, as the
            ' satellites give their added number fields theirs (GetLastLetter, GetNextLetter).
            Dim Letter As String = Nothing
            For Each Field As eBook.BusinessLayer.CLS_Template_Fields In Fields
                If Field Is Nothing Then Continue For
                Field.TemplateId = Cve_Doc
                If String.IsNullOrWhiteSpace(Field.FieldType) Then Field.FieldType = eBook.BusinessLayer.CLS_Template_Fields.DATA_TEXTO
                If String.Equals(Field.FieldType, eBook.BusinessLayer.CLS_Template_Fields.DATA_ENTERO, StringComparison.OrdinalIgnoreCase) AndAlso String.IsNullOrWhiteSpace(Field.Letter) Then
                    If Letter Is Nothing Then Letter = Fields.Where(Function(f) f IsNot Nothing).Select(Function(f) If(f.Letter, String.Empty)).Concat({If(GetLastLetter(Cve_Doc), String.Empty)}).
                        OrderBy(Function(l) l.Length).ThenBy(Function(l) l, StringComparer.OrdinalIgnoreCase).Last()
                    Letter = PROCNASA.BusinessLayer.CLS_AlphaNumericCodes.GetNextLetter(Letter)
                    Field.Letter = Letter
                End If
                Field.Id = Field.Save(ConnString)
            Next
        End Sub

        ''' <summary>
        ''' Adds to the tables of every book using this template the field columns they lack;
        ''' returns the books checked.
        ''' </summary>
        Public Function CheckRelatedBookStruct() As Integer
            Return CheckRelatedBookStruct(ConnectionString)
        End Function

        Public Function CheckRelatedBookStruct(ByVal ConnString As String) As Integer
            Dim Books As List(Of CLS_BookInfo) = New CLS_Conf_Bloq(ConnString).FindBy(New CLS_BookInfo With {.TemplateId = Cve_Doc})
            Dim Maestra As New CLS_MAESTRA With {.ConnectionString = ConnString}
            For Each Book As CLS_BookInfo In Books
                Maestra.AddMissingColumns(Book, Cve_Doc)
            Next
            Return Books.Count
        End Function

        Public Shared Function FindBy(ByVal Template As CLS_Template) As CLS_Template()
            Return ModDataHelper.FindBy(Template.ConnectionString, TableName, Template).ToArray()
        End Function

        Public Shared Function SimpleHelp_FindBy(ByVal Template As CLS_Template) As CLS_Template()
            Return FindBy(Template)
        End Function
        ''' <summary>The last column letter given to the template's fields (as the book engine's template gives it).</summary>
        Public Function GetLastLetter(ByVal TemplateId As Integer) As String
            Return New eBook.BusinessLayer.CLS_Template().GetLastLetter(TemplateId)
        End Function
    End Class
End Namespace
