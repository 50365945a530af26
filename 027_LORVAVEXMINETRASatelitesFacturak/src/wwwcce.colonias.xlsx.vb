' Describes a catalogue book of colonias with three string fields and supports registering it and
' its lookup help. GetTemplateFieldCollection builds the field list, and GetBookStructure wraps it
' with the book header info and version into a structure for the given assembly. FillHelpBook
' seeds the book only while its header table has no rows. GetorCreateHelp returns the book's
' lookup tab, creating the tab when none is found. All of these read m_BookName, so changing it
' points every step at a different book.
Imports LORVAVEX.EVRERA.DataAccess
Imports System
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Public Class cceColonias
    ' Constants this class reads whose declarations the first commit lacks (each named for what it holds).
    Private Const FinSearch As String = "FinSearch"

    ''' <summary>
    ''' Template version that GetBookStructure stamps on the structure.
    ''' </summary>
    Private miVersion As String = "1"
    Public m_BookName As String = "wwwcce.colonias.xlsx"

    Public Function GetTemplateFieldCollection() As CLS_Template_Field_Collection
        Try

            ' Fields are added in screen order at the same X and width, each placed 20 units below
            ' the last (Y = 25, 45, 65).
            Dim tFieldsCollection As New CLS_Template_Field_Collection
            Dim tField As New CLS_Template_Fields

            'Field: c_CodSAT
            tField = New CLS_Template_Fields
            tField.Coord_X = 5
            tField.Coord_Y = 25
            tField.Description = "c_CodSAT"
            tField.Documentation = "Código de Colonia Asignado por Sat"
            tField.FieldName = "c_CodSAT"
            tField.FieldType = CLS_Template_Fields.TYPE_String
            tField.Hide = False
            tField.Length = 5
            tField.isMandatory = True
            tField.Letter = String.Empty
            tField.Read_Only = False
            tField.SectionType = "E"
            tField.TabIndex = 1
            tField.Width = 112
            tFieldsCollection.Add(tField)

            'Fields: Cp
            tField = New CLS_Template_Fields
            tField.Coord_X = 5
            tField.Coord_Y = 45
            tField.Description = "Cp"
            tField.Documentation = "Código Postal d la Colonia"
            tField.FieldName = "Cp"
            tField.FieldType = CLS_Template_Fields.TYPE_String
            tField.Hide = False
            tField.Length = 6
            tField.isMandatory = True
            tField.Letter = String.Empty
            tField.Read_Only = False
            tField.SectionType = "E"
            tField.TabIndex = 1
            tField.Width = 112
            tFieldsCollection.Add(tField)

            'Fields: Nombre
            tField = New CLS_Template_Fields
            tField.Coord_X = 5
            tField.Coord_Y = 65
            tField.Description = "Nombre"
            tField.Documentation = "Nombre d la Colonia"
            tField.FieldName = "Nombre"
            tField.FieldType = CLS_Template_Fields.TYPE_String
            tField.Hide = False
            tField.Length = 300
            tField.isMandatory = False
            tField.Letter = String.Empty
            tField.Read_Only = False
            tField.SectionType = "E"
            tField.TabIndex = 2
            tField.Width = 112
            tFieldsCollection.Add(tField)

            Return tFieldsCollection
        Catch ex As Exception
            ' Callers get a plain Exception carrying only the message. Unlike in GetBookStructure,
            ' the original exception is not attached as the inner one.
            Throw New Exception(ex.Message)
        End Try

    End Function
    Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
        Dim BookStructure As CLS_BookStructure = Nothing
        Try
            ' Define Book table header info
            Dim BookInfo As New CLS_BookInfo
            With BookInfo
                ' The book name serves as both name and description, in the header info and in the
                ' template.
                .Description = m_BookName
                .IsForModule = True
                .Name = m_BookName
            End With

            Dim Template As New CoreFoundation.eBook.BusinessLayer.CLS_Template
            With Template
                .Description = m_BookName
                .Fields = GetTemplateFieldCollection()
                .Version = miVersion
            End With
            BookStructure = New CLS_BookStructure(AssemblyName, BookInfo, m_BookName, Template)
        Catch ex As Exception
            Throw New Exception(String.Format("Error while getting book structure. {0}", ex.Message), ex)
        End Try

        Return BookStructure
    End Function

    Public Function FillHelpBook() As Boolean
        Dim BookDataSet As New CLS_BookDataset(m_BookName)

        If BookDataSet IsNot Nothing Then
            If BookDataSet.HeaderTable IsNot Nothing Then
                ' Seeding runs only on an empty header table. If rows are present or the table is
                ' null, the function ends without a Return and yields False.
                If BookDataSet.HeaderTable.Rows.Count = 0 Then
                    Dim Maestra As New CLS_MAESTRA
                    Dim TableName As String = Maestra.GetHeaderTableName(m_BookName)
                    Dim BookId As Integer = Maestra.GetBookIdbyTableName(TableName)

                    ' The script text has its [TableName] and [BookId] placeholders filled in. It
                    ' is then split on | into statements that run in order on one transactional
                    ' command.
                    Dim Scripts As String() = String.Empty.Replace("[TableName]", TableName).Replace("[BookId]", CStr(BookId)).Split("|")
                    Dim Counter As Integer = 0
                    Dim Command As New CLS_SqlCommandWithTransaction(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)
                    For Each Script As String In Scripts
                        Counter += 1
                        Command.ExecuteNonQuery(Script)
                        ' Shows progress on the DevExpress wait form, for example Procesando 2 de
                        ' 3.
                        DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Procesando " & Counter.ToString & " de " & Scripts.Count.ToString)
                    Next
                    ' The commit runs only after every statement has run; an exception from
                    ' ExecuteNonQuery leaves the loop before this line.
                    Command.CommitTransaction()
                    Return True
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns the Id of the help tab, not of the book, despite the variable name. The result is 0
    ''' when the book is missing or has no positive Id.
    ''' </summary>
    Public Function GetorCreateHelp() As Integer
        Try

            'Verify if Book is defined
            Dim BookInfo = (New CoreFoundation.eBook.BusinessLayer.CLS_Book).GetBook(m_BookName)
            Dim TabEstInfo As CLS_TabEstInfo
            Dim BookId As Integer
            If BookInfo IsNot Nothing Then
                If BookInfo.Id > 0 Then

                    Dim tab As New CoreFoundation.eBook.BusinessLayer.CLS_HELP

                    'Create show tabs (according to the selection)
                    'Add help code
                    TabEstInfo = New CLS_TabEstInfo
                    TabEstInfo.Description = "Colonias"

                    'Gets existing Tab
                    Dim tabs = tab.FindBy(TabEstInfo)
                    If tabs IsNot Nothing Then
                        If tabs.Count > 0 Then
                            BookId = tabs(0).Id
                        Else
                            ' An empty result jumps into the Else branch, so both an empty list
                            ' and a null result create the tab.
                            GoTo ADDTAB
                        End If
                    Else
ADDTAB:
                        'Add help code
                        TabEstInfo.Field1 = "c_CodSAT"
                        TabEstInfo.Field2 = "Cp"
                        TabEstInfo.Field3 = "Nombre"
                        TabEstInfo.Code = FinSearch & BookInfo.Id.ToString
                        TabEstInfo.Header1 = "Codigo Sat"
                        TabEstInfo.Header2 = "Cp"
                        TabEstInfo.Header3 = "Nombre"
                        ' The new tab points at the book's header table and shows its three fields
                        ' under the headers set here. The value returned by Save becomes the
                        ' function's result.
                        TabEstInfo.TableName = BookInfo.HeaderTableName
                        BookId = tab.Save(TabEstInfo)
                    End If
                End If
            End If
            Return BookId
        Catch ex As Exception
            Throw (ex)
        End Try
    End Function

End Class
