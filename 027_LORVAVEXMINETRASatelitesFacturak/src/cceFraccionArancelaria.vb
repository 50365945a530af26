' Defines the "Fraccion Arancelaria" catalog book, seeds its rows and registers a lookup help
' entry for it, following the same pattern as the other catalog classes here. GetBookStructure
' combines book metadata, including the module name from Catalogos.NombreModulo, with the
' five-field template from GetTemplateFieldCollection. FillHelpBook fills the header table from
' Catalogos.FraccionesArancelarias only while that table is empty. GetorCreateHelp returns the Id
' of a help entry found by its fixed description, or saves a new one keyed to the book's Id and
' header table. Both branches of GetorCreateHelp depend on GetBook returning a book with a
' positive Id.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Public Class cceFraccionArancelaria

    Private ccVersion As String = "1.0.0.0"
    ''' <summary>
    ''' Contains a space; the same string is the key for CLS_BookDataset and GetBook and the name in
    ''' the book structure.
    ''' </summary>
    Public m_BookName As String = "Fraccion Arancelaria"

    ''' <summary>
    ''' Five fields sit in one column at X = 5, with Y stepping by 20 from 25 (25, 45, 65, 85, 105)
    ''' and TabIndex 1 to 5 matching that order.
    ''' </summary>
    Public Function GetTemplateFieldCollection() As CLS_Template_Field_Collection
        Try
            Dim TFC As New CLS_Template_Field_Collection
            Dim TF1 As New CLS_Template_Fields

            TF1 = New CLS_Template_Fields
            TF1.Coord_X = 5
            TF1.Coord_Y = 25
            TF1.Description = "Campo1"
            TF1.Documentation = "Fraccion Arancelaria"
            TF1.FieldName = "Campo1"
            TF1.FieldType = TemplateField_Types.ftString
            TF1.Hide = False
            TF1.Length = 10
            ' Campo1 is the only mandatory field in this book.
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
            TF1.Documentation = ""
            TF1.Documentation = String.Empty
            TF1.FieldName = "Campo2"
            TF1.FieldType = TemplateField_Types.ftString
            TF1.Hide = False
            ' Campo2 has no documentation text and the largest length here, 4000, while the
            ' description in Campo3 is capped at 30.
            TF1.Length = 4000
            TF1.isMandatory = False
            TF1.Letter = String.Empty
            TF1.Read_Only = False
            TF1.SectionType = "E"
            TF1.TabIndex = 2
            TF1.Width = 112
            TFC.Add(TF1)

            TF1 = New CLS_Template_Fields
            TF1.Coord_X = 5
            TF1.Coord_Y = 65
            TF1.Description = "Campo3"
            TF1.Documentation = "Descripcion de la fraccion"
            TF1.FieldName = "Campo3"
            TF1.FieldType = TemplateField_Types.ftString
            TF1.Hide = False
            TF1.Length = 30
            TF1.isMandatory = False
            TF1.Letter = String.Empty
            TF1.Read_Only = False
            TF1.SectionType = "E"
            TF1.TabIndex = 3
            TF1.Width = 112
            TFC.Add(TF1)

            TF1 = New CLS_Template_Fields
            TF1.Coord_X = 5
            TF1.Coord_Y = 85
            TF1.Description = "Campo4"
            TF1.Documentation = "Fecha_Inicio_Vigencia"
            TF1.FieldName = "Campo4"
            ' The validity start and end dates are typed ftString, so they are kept as text of up
            ' to 20 characters.
            TF1.FieldType = TemplateField_Types.ftString
            TF1.Hide = False
            TF1.Length = 20
            TF1.isMandatory = False
            TF1.Letter = String.Empty
            TF1.Read_Only = False
            TF1.SectionType = "E"
            TF1.TabIndex = 4
            TF1.Width = 112
            TFC.Add(TF1)

            TF1 = New CLS_Template_Fields
            TF1.Coord_X = 5
            TF1.Coord_Y = 105
            TF1.Description = "Campo5"
            TF1.Documentation = "Fecha_Fin_Vigencia"
            TF1.FieldName = "Campo5"
            TF1.FieldType = TemplateField_Types.ftString
            TF1.Hide = False
            TF1.Length = 20
            TF1.isMandatory = False
            TF1.Letter = String.Empty
            TF1.Read_Only = False
            TF1.SectionType = "E"
            TF1.TabIndex = 5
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
            ' The description "Fracciones Arancelarias" differs from the Name, which stays
            ' m_BookName.
            BookInfo.Description = "Fracciones Arancelarias"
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

    Public Function FillHelpBook() As Boolean
        Dim HelpBook As New CLS_BookDataset(Me.m_BookName)
        Dim row As System.Data.DataRow
        If HelpBook IsNot Nothing Then
            'recorrer todos los elementos
            If HelpBook.HeaderTable IsNot Nothing Then
                ' Seeding runs only on an empty table, so rows already stored are never duplicated
                ' or replaced.
                If HelpBook.HeaderTable.Rows.Count = 0 Then
                    ' Records in the catalog string are separated by "|".
                    For Each str As String In Catalogos.FraccionesArancelarias().Split("|")
                        row = HelpBook.HeaderTable.NewRow
                        ' VB string literals have no escape sequences, so "\" is a single
                        ' backslash, the column separator for this catalog. Each record needs at
                        ' least five parts so that Arr(0) to Arr(4) exist.
                        Dim Arr() As String = str.Split("\")
                        row.Item("Campo1") = Arr(0)
                        row.Item("Campo2") = Arr(1)
                        row.Item("Campo3") = Arr(2)
                        row.Item("Campo4") = Arr(3)
                        row.Item("Campo5") = Arr(4)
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
                    ' The probe is matched on this fixed description rather than on m_BookName.
                    ' The saved entry keeps the same description, so later probes carry a matching
                    ' value.
                    tboh.Description = "Fracciones Arancelarias"
                    Dim m_list As List(Of CLS_TabEstInfo) = BH.FindBy(tboh)
                    ' When several entries match, the first one's Id is used.
                    If IsNothing(m_list) = False AndAlso m_list.Count > 0 Then
                        helpid = m_list(0).Id
                    Else
                        ' Only Campo1 to Campo3 are registered on the help entry; the two
                        ' validity-date columns are left out.
                        tboh.Field1 = "Campo1"
                        tboh.Field2 = "Campo2"
                        tboh.Field3 = "Campo3"
                        ' The code is the catalog prefix followed by the book Id; for example,
                        ' book Id 12 gives the prefix plus "12".
                        tboh.Code = Catalogos.PrefijoCodigo() & BookInfo.Id.ToString()
                        tboh.Header1 = "Fraccion Arancelaria"
                        ' Header2 is the bare field name, in line with Campo2 having empty
                        ' documentation.
                        tboh.Header2 = "Campo2"
                        tboh.Header3 = "Descripcion de la fraccion"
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
