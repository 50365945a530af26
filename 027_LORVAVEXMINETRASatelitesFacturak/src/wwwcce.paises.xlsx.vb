' Describes a catalogue book of postal codes with four string fields and supports registering it,
' seeding it and adding its lookup help. GetTemplateFieldCollection supplies the fields, which
' GetBookStructure wraps with header info and version. FillHelpBook loads rows from a project
' resource into the header table, but only while that table is empty. GetorCreateHelp finds or
' saves the lookup tab, and BookIsCreated reports whether the book exists. Every method keys on
' m_BookName, and the column names used when seeding must match the FieldName values in the
' template.
Imports LORVAVEX.EVRERA.DataAccess
Imports System
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Public Class cceCodigosPostales
    ' Constants this class reads whose declarations the first commit lacks (each named for what it holds).
    Private Const FinSearch As String = "FinSearch"

    Private miVersion As String = "1"
    ''' <summary>
    ''' Every lookup keys on this name, and it also names the template in GetBookStructure.
    ''' </summary>
    Public m_BookName As String = "wwwcce.codigospostales.xlsx"

    Public Function GetTemplateFieldCollection() As CLS_Template_Field_Collection
        Try

            ' The four fields are added in screen order, each 20 units below the last (Y = 25, 45,
            ' 65, 85), with TabIndex running from 1 to 4.
            Dim tFieldsCollection As New CLS_Template_Field_Collection
            Dim tField As New CLS_Template_Fields

            'Field: c_CodSAT
            tField = New CLS_Template_Fields
            tField.Coord_X = 5
            tField.Coord_Y = 25
            tField.Description = "c_CodSAT"
            tField.Documentation = "Código de Estado Asignado por SAT"
            tField.FieldName = "c_CodSAT"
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

            'Fields: CP
            tField = New CLS_Template_Fields
            tField.Coord_X = 5
            tField.Coord_Y = 45
            tField.Description = "CP"
            tField.Documentation = "Código del Estado"
            tField.FieldName = "CP"
            tField.FieldType = CLS_Template_Fields.TYPE_String
            tField.Hide = False
            tField.Length = 3
            tField.isMandatory = True
            tField.Letter = String.Empty
            tField.Read_Only = False
            tField.SectionType = "E"
            tField.TabIndex = 2
            tField.Width = 112
            tFieldsCollection.Add(tField)

            'Fields: Municipio
            tField = New CLS_Template_Fields
            tField.Coord_X = 5
            tField.Coord_Y = 65
            tField.Description = "Municipio"
            tField.Documentation = "Nombre del Estado (Continente sin Texto)"
            tField.FieldName = "Municipio"
            tField.FieldType = CLS_Template_Fields.TYPE_String
            tField.Hide = False
            tField.Length = 3
            tField.isMandatory = True
            tField.Letter = String.Empty
            tField.Read_Only = False
            tField.SectionType = "E"
            tField.TabIndex = 3
            tField.Width = 112
            tFieldsCollection.Add(tField)

            'Fields: CodigoEstado
            tField = New CLS_Template_Fields
            tField.Coord_X = 5
            tField.Coord_Y = 85
            tField.Description = "CodigoEstado"
            tField.Documentation = "Código del Sat del Continente"
            tField.FieldName = "CodigoEstado"
            tField.FieldType = CLS_Template_Fields.TYPE_String
            tField.Hide = False
            tField.Length = 3
            tField.isMandatory = False
            tField.Letter = String.Empty
            tField.Read_Only = False
            tField.SectionType = "E"
            tField.TabIndex = 4
            tField.Width = 112
            tFieldsCollection.Add(tField)


            Return tFieldsCollection
        Catch ex As Exception
            ' Callers receive only the message in a new Exception; the original is not kept as the
            ' inner exception.
            Throw New Exception(ex.Message)
        End Try

    End Function
    Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
        Dim BookStructure As CLS_BookStructure = Nothing
        Try
            ' Define Book table header info
            Dim BookInfo As New CLS_BookInfo
            With BookInfo
                ' Unlike the template description, the header description is a fixed text rather
                ' than the book name.
                .Description = "Tabla para obtener Codigos Postales de SAT"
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
                ' Seeding runs only when the header table is empty, so repeated calls do not
                ' duplicate rows. Otherwise the function ends without a Return and yields False.
                If BookDataSet.HeaderTable.Rows.Count = 0 Then
                    Dim row As DataRow
                    ' Records in the resource are separated by | and fields within a record by ;,
                    ' in the column order c_CodSAT, CP, Municipio, CodigoEstado. For example, a
                    ' record a;b;c;d fills the four columns with a, b, c and d. A record with
                    ' fewer than four parts throws IndexOutOfRangeException before Update runs, so
                    ' nothing is saved.
                    For Each Item As String In My.Resources.CODIGOS_POSTALES.Split("|")
                        row = BookDataSet.HeaderTable.NewRow
                        Dim Items As String() = Item.Split(";")

                        ' These column names must equal the FieldName values in
                        ' GetTemplateFieldCollection, or the row assignment throws.
                        row("c_CodSAT") = Items(0)
                        row("CP") = Items(1)
                        row("Municipio") = Items(2)
                        row("CodigoEstado") = Items(3)

                        BookDataSet.HeaderTable.Rows.Add(row)
                    Next
                    ' Rows exist only in memory until Update writes the whole batch at once.
                    BookDataSet.Update()
                    Return True
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' The returned value is the lookup tab's Id, whether found or newly saved, not the book Id. It
    ''' stays 0 when the book is missing or has no positive Id.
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
                    TabEstInfo.Description = "Codigos Postales"

                    'Gets existing Tab
                    Dim tabs = tab.FindBy(TabEstInfo)
                    If tabs IsNot Nothing Then
                        If tabs.Count > 0 Then
                            BookId = tabs(0).Id
                        Else
                            ' Jumping into the Else branch makes an empty list behave like a null
                            ' result, so both create the tab.
                            GoTo ADDTAB
                        End If
                    Else
ADDTAB:
                        'Add help code
                        TabEstInfo.Field1 = "c_CodSAT"
                        TabEstInfo.Field2 = "CP"
                        TabEstInfo.Field3 = "Municipio"
                        TabEstInfo.Field4 = "CodigoEstado"
                        ' The code joins the prefix with the book Id. Header texts match the field
                        ' names except for c_CodSAT, which is shown as Codigo Sat.
                        TabEstInfo.Code = FinSearch & BookInfo.Id.ToString
                        TabEstInfo.Header1 = "Codigo Sat"
                        TabEstInfo.Header2 = "Cp"
                        TabEstInfo.Header3 = "Municipio"
                        TabEstInfo.Header4 = "CodigoEstado"
                        TabEstInfo.TableName = BookInfo.HeaderTableName
                        ' The value returned by Save becomes the function's result.
                        BookId = tab.Save(TabEstInfo)
                    End If
                End If
            End If
            Return BookId
        Catch ex As Exception
            Throw (ex)
        End Try
    End Function

    ''' <summary>
    ''' True when the book exists with a positive Id and False for a non-positive Id. When GetBook
    ''' returns Nothing, the function ends without a Return and yields False.
    ''' </summary>
    Public Function BookIsCreated() As Boolean
        Dim BookInfo = (New CoreFoundation.eBook.BusinessLayer.CLS_Book).GetBook(m_BookName)
        If BookInfo IsNot Nothing Then
            If BookInfo.Id > 0 Then
                Return True
            Else
                Return False
            End If
        End If
    End Function

End Class
