' Defines the "Incoterms" catalog book with a two-field template, seeds it from
' Catalogos.Incoterms and registers a lookup help entry for it. GetBookStructure wraps the
' template from GetTemplateFieldCollection together with book metadata that includes the module
' name. FillHelpBook writes rows into the header table only when that table is empty.
' GetorCreateHelp returns an existing help entry found by the "INCOTERMS" description, or saves a
' new one, and leaves 0 when the book is not found with a positive Id.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Public Class cceIncoterm

    Private ccVersion As String = "1.0.0.0"
    Public m_BookName As String = "Incoterms"

    ''' <summary>
    ''' Two fields sit at X = 5 and Y = 25 and 45, with TabIndex 1 and 2. Campo1 is a mandatory
    ''' three-character code, and Campo2 is an optional name of up to 300 characters.
    ''' </summary>
    Public Function GetTemplateFieldCollection() As CLS_Template_Field_Collection
        Try
            Dim TFC As New CLS_Template_Field_Collection
            Dim TF1 As New CLS_Template_Fields

            TF1 = New CLS_Template_Fields
            TF1.Coord_X = 5
            TF1.Coord_Y = 25
            TF1.Description = "Campo1"
            TF1.Documentation = "Codigo de Incoterm"
            TF1.FieldName = "Campo1"
            TF1.FieldType = TemplateField_Types.ftString
            TF1.Hide = False
            TF1.Length = 3
            TF1.isMandatory = True
            TF1.Letter = String.Empty
            TF1.Read_Only = False
            TF1.SectionType = "E"
            TF1.TabIndex = 1
            TF1.Width = 112
            TFC.Add(TF1)

            TF1 = New CLS_Template_Fields
            TF1.Coord_X = 5
            TF1.Coord_Y = 45
            TF1.Description = "Campo2"
            TF1.Documentation = "Nombre del incoterm"
            TF1.FieldName = "Campo2"
            TF1.FieldType = TemplateField_Types.ftString
            TF1.Hide = False
            TF1.Length = 300
            TF1.isMandatory = False
            TF1.Letter = String.Empty
            TF1.Read_Only = False
            TF1.SectionType = "E"
            TF1.TabIndex = 2
            TF1.Width = 112
            TFC.Add(TF1)

            Return TFC
        Catch ex As Exception
            ' Callers receive a plain Exception carrying only the message, without the original
            ' type or an inner exception.
            Throw New Exception(ex.Message)
        End Try
    End Function

    Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
        Dim BookStr As CLS_BookStructure = Nothing

        Try
            Dim BookInfo As New CLS_BookInfo
            ' The upper-case description "INCOTERMS" is the same text GetorCreateHelp uses for its
            ' help entry, while Name stays m_BookName.
            BookInfo.Description = "INCOTERMS"
            BookInfo.IsForModule = True
            BookInfo.ModuleName = Catalogos.NombreModulo()
            BookInfo.Name = Me.m_BookName

            Dim Template As New CLS_Template
            Template.Description = Me.m_BookName
            Template.Fields = GetTemplateFieldCollection()
            Template.Version = ccVersion

            BookStr = New CLS_BookStructure(AssemblyName, BookInfo, Me.m_BookName, Template)

        Catch ex As Exception
            ' The original error is kept as the inner exception, and its message is appended to
            ' the Spanish text.
            Throw New Exception(String.Format("No se pudo generar la estructura del libro {0}", ex.Message), ex)
        End Try
        Return BookStr
    End Function

    ''' <summary>
    ''' Returns True only when an empty table was seeded and saved; otherwise False.
    ''' </summary>
    Public Function FillHelpBook() As Boolean
        Dim HelpBook As New CLS_BookDataset(Me.m_BookName)
        Dim row As System.Data.DataRow
        If HelpBook IsNot Nothing Then
            'recorrer todos los elementos
            If HelpBook.HeaderTable IsNot Nothing Then
                ' Seeding runs only on an empty table, so rows already stored are never duplicated
                ' or replaced.
                If HelpBook.HeaderTable.Rows.Count = 0 Then
                    ' Records are separated by "|" and columns by ";". Only the first two parts of
                    ' each record are read, into Campo1 and Campo2.
                    For Each str As String In Catalogos.Incoterms().Split("|")
                        row = HelpBook.HeaderTable.NewRow
                        Dim Arr() As String = str.Split(";")
                        row.Item("Campo1") = Arr(0)
                        row.Item("Campo2") = Arr(1)
                        HelpBook.HeaderTable.Rows.Add(row)
                    Next
                    ' Update is called once, after every new row has been added.
                    HelpBook.Update()
                    ' Paths that skip seeding reach End Function and return the Boolean default
                    ' False.
                    Return True
                End If
            End If
        End If
    End Function

    Public Function GetorCreateHelp() As Integer
        ' Stays 0 when GetBook returns Nothing or a book whose Id is not above 0.
        Dim helpid As Integer
        Try
            Dim tMTD As New CLS_Book
            Dim BookInfo As CLS_BookInfo = tMTD.GetBook(Me.m_BookName)
            If BookInfo IsNot Nothing Then
                If BookInfo.Id > 0 Then
                    Dim BH As New CLS_HELP
                    Dim tboh As New CLS_TabEstInfo
                    tboh.Description = "INCOTERMS"
                    ' At this point the probe carries only the Description set above.
                    Dim m_list As List(Of CLS_TabEstInfo) = BH.FindBy(tboh)
                    ' When several entries match, the first one's Id is used.
                    If IsNothing(m_list) = False AndAlso m_list.Count > 0 Then
                        helpid = m_list(0).Id
                    Else
                        ' Only two columns are mapped, so Field3 and Header3 stay unset on this
                        ' help entry.
                        tboh.Field1 = "Campo1"
                        tboh.Field2 = "Campo2"
                        ' The code is the catalog prefix followed by the book Id; for example,
                        ' book Id 3 gives the prefix plus "3".
                        tboh.Code = Catalogos.PrefijoCodigo() & BookInfo.Id.ToString()
                        tboh.Header1 = "Codigo de Incoterm"
                        tboh.Header2 = "Campo2"
                        ' Links the help entry to the header table name that GetBook reports for
                        ' this book.
                        tboh.TableName = BookInfo.HeaderTableName
                        helpid = BH.Save(tboh)
                    End If
                End If
            End If

        Catch ex As Exception
            Throw ex
        End Try
        Return helpid
    End Function

End Class
