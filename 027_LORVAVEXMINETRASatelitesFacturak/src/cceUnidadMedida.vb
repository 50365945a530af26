' Defines a two-column units-of-measure catalog book (Code, Name), fills it with default rows and
' registers a lookup over it. The template from GetTemplateFieldCollection and the book info are
' combined in GetBookStructure, while FillHelpBook and GetorCreateHelp find the book through
' m_BookName and work on the Code and Name columns, so the book name and field names must agree
' across all three. GetorCreateHelp returns 0 whenever the book is missing or its Id is not
' positive.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Public Class cceUnidadMedida
    Private Version As String = "3.3.23.2"
    Public m_BookName As String = "UnidadMedida"
    ''' <summary>
    ''' Code is mandatory and limited to 2 characters, Name optional up to 300; both are
    ''' header-section ("E") fields drawn at X 5, Y 25 and 45, tabbed in that order.
    ''' </summary>
    Public Function GetTemplateFieldCollection() As CLS_Template_Field_Collection
        Dim coll As New CLS_Template_Field_Collection
        Dim col As New CLS_Template_Fields
        Try

            col = New CLS_Template_Fields
            col.Coord_X = 5
            col.Coord_Y = 25
            col.Description = "Code"
            col.Documentation = "Código"
            col.FieldName = "Code"
            col.FieldType = "System.String"
            col.Hide = False
            col.Length = 2
            col.isMandatory = True
            col.Letter = String.Empty
            col.Read_Only = False
            col.SectionType = "E"
            col.TabIndex = 1
            col.Width = 112
            coll.Add(col)

            col = New CLS_Template_Fields
            col.Coord_X = 5
            col.Coord_Y = 45
            col.Description = "Name"
            col.Documentation = "Nombre"
            col.FieldName = "Name"
            col.FieldType = "System.String"
            col.Hide = False
            col.Length = 300
            col.isMandatory = False
            col.Letter = String.Empty
            col.Read_Only = False
            col.SectionType = "E"
            col.TabIndex = 2
            col.Width = 112
            coll.Add(col)


            Return coll
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Failures are rethrown wrapped, keeping the original as inner exception; on success the
    ''' returned structure is never Nothing.
    ''' </summary>
    Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
        Dim bookStructure As CLS_BookStructure = Nothing
        Try
            Dim bookInfo As New CLS_BookInfo
            bookInfo.Description = "Catalogo Unidad de Medida"
            bookInfo.IsForModule = True
            bookInfo.ModuleName = ModuleInformation.Facturak
            bookInfo.Name = Me.m_BookName

            Dim template As New CLS_Template
            template.Description = Me.m_BookName
            template.Fields = Me.GetTemplateFieldCollection
            template.Version = Version

            bookStructure = New CLS_BookStructure(AssemblyName, bookInfo, Me.m_BookName, template)
        Catch ex As Exception
            Throw New Exception(String.Format("Ocurrió un error al crear la estructura del libro. Module GetBook, ccePais. {0}", ex.Message), ex)
        End Try
        Return bookStructure
    End Function

    ''' <summary>
    ''' Fills the header table only when it has no rows, then returns True after Update persists
    ''' them; a non-empty or missing table returns False by default.
    ''' </summary>
    Public Function FillHelpBook() As Boolean
        Dim clsB As New CLS_BookDataset(m_BookName)
        Dim row As DataRow
        If Not clsB Is Nothing Then
            If Not clsB.HeaderTable Is Nothing Then
                If clsB.HeaderTable.Rows.Count = 0 Then
                    For Each Codigo As String In Utilerias.GetMedidas.Split("|")
                        row = clsB.HeaderTable.NewRow
                        Dim Arr() As String
                        ' Each "|"-separated entry from GetMedidas must hold at least one ";": the
                        ' text before it becomes Code and the next piece Name, and any further
                        ' pieces are ignored.
                        Arr = Codigo.Split(";")
                        row("Code") = Arr(0)
                        row("Name") = Arr(1)
                        clsB.HeaderTable.Rows.Add(row)
                    Next
                    clsB.Update()
                    Return True
                End If
            End If
        End If
    End Function


    Public Function GetorCreateHelp() As Int32
        Dim clsTI As CLS_TabEstInfo
        Dim clsHelp As CLS_HELP
        Dim helpId As Integer
        Dim list As List(Of CLS_TabEstInfo)
        Try
            Dim bo As CLS_BookInfo = New CLS_Book().GetBook(Me.m_BookName)
            If Not bo Is Nothing Then
                If (bo.Id > 0) Then
                    clsHelp = New CLS_HELP
                    clsTI = New CLS_TabEstInfo
                    clsTI.Description = "Catálogo Unidad de Medida"
                    ' Matching uses the Description text only, so the first existing entry with
                    ' this description is returned without checking its table or fields.
                    list = clsHelp.FindBy(clsTI)
                    If Not list Is Nothing Then
                        If list.Count > 0 Then
                            helpId = list(0).Id
                            Return helpId
                        End If
                    End If
                    clsTI.Field1 = "Code"
                    clsTI.Field2 = "Name"
                    ' For book Id 12 the Code becomes "ID_LIB12"; TableName and Field1/Field2 tell
                    ' the lookup which table and columns to show.
                    clsTI.Code = "ID_LIB" & bo.Id.ToString
                    clsTI.Header1 = "Código"
                    clsTI.Header2 = "Name"
                    clsTI.TableName = bo.HeaderTableName
                    helpId = clsHelp.Save(clsTI)
                End If
            End If
            Return helpId
        Catch ex As Exception
            Throw ex
        End Try
    End Function
End Class
