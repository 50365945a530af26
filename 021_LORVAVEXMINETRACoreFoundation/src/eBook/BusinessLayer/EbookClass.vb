' Five book classes, each deriving from CLS_InternalBook, give a book name and the layout of its
' entry fields. Each class exposes its name three ways: a constant, a shared function and an
' instance property, all returning the same literal. Each class has a shared factory,
' GetTemplateFieldStruct, that builds a new CLS_Template_Field_Collection on every call. It fills
' one CLS_Template_Fields object per field with position, description, name, type, mandatory flag,
' length, letter, read-only flag, section type and tab order, then adds them in a fixed order. On
' any error the factory writes the message to the console and throws the exception again, so
' callers get either the full list or an exception.
Imports MinetraCore.v5._1._0._36.LORVAVEX.CORE.FOUNDATION

Namespace eBook.BusinessLayer
#Region "Classi dei Libri"


#Region "Individui"

    ''' <summary>
    ''' Book whose template has eight fields: four mandatory text fields in the left column and four
    ''' optional category fields in the right column.
    ''' </summary>
    Public Class CLS_IND_AN_PROF
        Inherits CLS_InternalBook
        ''' <summary>
        ''' The literal "IND_AN_PROF" is written here, in getBookName and in BookName as three
        ''' separate copies. A rename must touch all three, or callers using different accessors
        ''' will see different names.
        ''' </summary>
        Public Const m_BookName As String = "IND_AN_PROF"
        ''' <summary>
        ''' Shared accessor, so the name is available from the type alone without creating an
        ''' instance.
        ''' </summary>
        Public Shared Function getBookName() As String
            Return "IND_AN_PROF"
        End Function
        ''' <summary>
        ''' Instance property that returns its own copy of the literal rather than reading
        ''' m_BookName.
        ''' </summary>
        Public ReadOnly Property BookName As String
            Get
                Return "IND_AN_PROF"
            End Get
        End Property

        ''' <summary>
        ''' Builds a new collection on each call, so no two callers share field objects. Fields are
        ''' added left column top to bottom, then right column top to bottom. Collection order
        ''' therefore matches ascending TabIndex: 0, 4, 8, 12 on the left and 16, 20, 24, 28 on the
        ''' right.
        ''' </summary>
        Public Shared Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
            Try
                ' The collection is created inside the Try. If any assignment or Add throws, the
                ' partly filled list is dropped and never returned.
                Dim L_coll_Template_FieldCollection As New CLS_Template_Field_Collection
                ' Eight separate field objects are declared up front, one per template entry. Each
                ' one is filled and added exactly once below.
                Dim struct_Field_1 As New CLS_Template_Fields
                Dim struct_Field_2 As New CLS_Template_Fields
                Dim struct_Field_3 As New CLS_Template_Fields
                Dim struct_Field_4 As New CLS_Template_Fields
                Dim struct_Field_5 As New CLS_Template_Fields
                Dim struct_Field_6 As New CLS_Template_Fields
                Dim struct_Field_7 As New CLS_Template_Fields
                Dim struct_Field_8 As New CLS_Template_Fields

                ' Layout grid used by this book: left column at X=5, right column at X=305, rows
                ' 20 units apart starting at Y=5. The fourth row therefore sits at 5+3*20=65.
                struct_Field_1.Coord_X = 5
                struct_Field_1.Coord_Y = 5
                struct_Field_1.Description = TF_DESC_INT_COD_GLU
                struct_Field_1.FieldName = TF_NOME_INTESTAZIONE
                struct_Field_1.FieldType = TF_NOME_TIPO_ALFA
                ' The first four fields are mandatory; the four category fields added from the
                ' right column onward are not.
                struct_Field_1.isMandatory = True
                struct_Field_1.Length = 50
                ' Plain text fields carry an empty Letter. Only the category-type fields further
                ' down set Letter, each from its own constant.
                struct_Field_1.Letter = String.Empty
                struct_Field_1.Read_Only = False
                ' Every field built anywhere in this file uses section type 'E'.
                struct_Field_1.SectionType = "E"c
                ' Tab indexes advance by 4 per field (0, 4, 8, ...), leaving gaps between
                ' consecutive values.
                struct_Field_1.TabIndex = 0
                L_coll_Template_FieldCollection.Add(struct_Field_1)

                ' Second row of the left column: Y=25, one 20-unit step below the first field,
                ' with TabIndex 4.
                struct_Field_2.Coord_X = 5
                struct_Field_2.Coord_Y = 25
                struct_Field_2.Description = TF_DESC_NOME_CODICE_INTERNO
                struct_Field_2.FieldName = TF_NOME_NOME_CODICE_INTERNO
                struct_Field_2.FieldType = TF_NOME_TIPO_ALFA
                struct_Field_2.isMandatory = True
                struct_Field_2.Length = 50
                struct_Field_2.Letter = String.Empty
                struct_Field_2.Read_Only = False
                struct_Field_2.SectionType = "E"c
                struct_Field_2.TabIndex = 4
                L_coll_Template_FieldCollection.Add(struct_Field_2)

                struct_Field_3.Coord_X = 5
                struct_Field_3.Coord_Y = 45
                struct_Field_3.Description = TF_DESC_NOME_RAGI_SOCIA
                struct_Field_3.FieldName = TF_NOME_NOME_RAGI_SOCIA
                ' The long alphanumeric type is paired with Length 250 here and in field 4. The
                ' short alphanumeric type is paired with Length 50.
                struct_Field_3.FieldType = TF_NOME_TIPO_ALFA_LONG
                struct_Field_3.isMandatory = True
                struct_Field_3.Length = 250
                struct_Field_3.Letter = String.Empty
                struct_Field_3.Read_Only = False
                struct_Field_3.SectionType = "E"c
                struct_Field_3.TabIndex = 8
                L_coll_Template_FieldCollection.Add(struct_Field_3)


                ' Fourth and last left-column row at Y=65, TabIndex 12.
                struct_Field_4.Coord_X = 5
                struct_Field_4.Coord_Y = 65
                struct_Field_4.Description = TF_DESC_NOME_RAGI_SOCIA_EXT
                struct_Field_4.FieldName = TF_NOME_NOME_RAGI_SOCIA_EXT
                struct_Field_4.FieldType = TF_NOME_TIPO_ALFA_LONG
                struct_Field_4.isMandatory = True
                struct_Field_4.Length = 250
                struct_Field_4.Letter = String.Empty
                struct_Field_4.Read_Only = False
                struct_Field_4.SectionType = "E"c
                struct_Field_4.TabIndex = 12
                L_coll_Template_FieldCollection.Add(struct_Field_4)

                ' The right column starts here at X=305 and restarts Y at 5, so field 5 lines up
                ' beside field 1.
                struct_Field_5.Coord_X = 305
                struct_Field_5.Coord_Y = 5
                struct_Field_5.Description = TF_CATEG_SERV_DES
                struct_Field_5.FieldName = TF_CATEG_SERV_NOME
                ' All four right-column fields share the category type. They differ only by their
                ' name, description and Letter constants.
                struct_Field_5.FieldType = TF_NOME_TIPO_CATEG
                struct_Field_5.isMandatory = False
                struct_Field_5.Length = 50
                ' Letter is taken from a category-specific constant, unlike the empty Letter on
                ' the text fields above.
                struct_Field_5.Letter = TF_CATEG_SERV_LETTERA
                struct_Field_5.Read_Only = False ' Enabled
                struct_Field_5.SectionType = "E"c
                struct_Field_5.TabIndex = 16
                L_coll_Template_FieldCollection.Add(struct_Field_5)

                ' Second right-column row, Y=25, beside field 2.
                struct_Field_6.Coord_X = 305
                struct_Field_6.Coord_Y = 25
                struct_Field_6.Description = TK_CAT_OGG_COL_DES
                struct_Field_6.FieldName = TK_CAT_OGG_COL_NOME
                struct_Field_6.FieldType = TF_NOME_TIPO_CATEG
                struct_Field_6.isMandatory = False
                struct_Field_6.Length = 50
                struct_Field_6.Letter = TK_CAT_OGG_COL_LETTERA
                struct_Field_6.Read_Only = False
                struct_Field_6.SectionType = "E"c
                struct_Field_6.TabIndex = 20
                L_coll_Template_FieldCollection.Add(struct_Field_6)

                ' Third right-column row, Y=45, beside field 3.
                struct_Field_7.Coord_X = 305
                struct_Field_7.Coord_Y = 45
                struct_Field_7.Description = TK_SOTTO_CAT_MT_DES
                struct_Field_7.FieldName = TK_SOTTO_CAT_MT_NOME
                struct_Field_7.FieldType = TF_NOME_TIPO_CATEG
                struct_Field_7.isMandatory = False
                struct_Field_7.Length = 50
                struct_Field_7.Letter = TK_SOTTO_CAT_MT_LETTERA
                struct_Field_7.Read_Only = False
                struct_Field_7.SectionType = "E"c
                struct_Field_7.TabIndex = 24
                L_coll_Template_FieldCollection.Add(struct_Field_7)

                ' Last right-column row, Y=65, beside field 4, with the highest TabIndex, 28.
                struct_Field_8.Coord_X = 305
                struct_Field_8.Coord_Y = 65
                struct_Field_8.Description = TK_CAT_AGG_DES
                struct_Field_8.FieldName = TK_CAT_AGG_NOME
                struct_Field_8.FieldType = TF_NOME_TIPO_CATEG
                struct_Field_8.isMandatory = False
                struct_Field_8.Length = 50
                struct_Field_8.Letter = TK_CAT_AGG_LETTERA
                struct_Field_8.Read_Only = False
                struct_Field_8.SectionType = "E"c
                struct_Field_8.TabIndex = 28
                L_coll_Template_FieldCollection.Add(struct_Field_8)

                ' Returns the eight entries in the order they were added.
                Return L_coll_Template_FieldCollection
            Catch ex As Exception
                ' On failure the message is written to standard output with the prefix "Errore
                ' Generico : ". The exception is then thrown again, so the caller still sees the
                ' failure and receives no collection.
                System.Console.WriteLine("Errore Generico : " & ex.Message)
                Throw ex
            End Try
        End Function
    End Class

    ''' <summary>
    ''' Book whose template matches IND_AN_PROF field by field: same coordinates, types, lengths,
    ''' letters, mandatory flags and tab indexes. Only the book name differs. The two lists are
    ''' separate code, so an edit to one is not reflected in the other.
    ''' </summary>
    Public Class CLS_IND_AN_TOTAL
        Inherits CLS_InternalBook
        ''' <summary>
        ''' "IND_AN_TOTAL" is repeated here, in getBookName and in BookName. All three copies must
        ''' stay identical.
        ''' </summary>
        Public Const m_BookName As String = "IND_AN_TOTAL"
        Public Shared Function getBookName() As String
            Return "IND_AN_TOTAL"
        End Function
        Public ReadOnly Property BookName As String
            Get
                Return "IND_AN_TOTAL"
            End Get
        End Property

        ''' <summary>
        ''' Same construction as in IND_AN_PROF: a new collection per call, left column then right
        ''' column, TabIndex 0 to 28 in steps of 4.
        ''' </summary>
        Public Shared Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
            Try
                Dim L_coll_Template_FieldCollection As New CLS_Template_Field_Collection
                Dim struct_Field_1 As New CLS_Template_Fields
                Dim struct_Field_2 As New CLS_Template_Fields
                Dim struct_Field_3 As New CLS_Template_Fields
                Dim struct_Field_4 As New CLS_Template_Fields
                Dim struct_Field_5 As New CLS_Template_Fields
                Dim struct_Field_6 As New CLS_Template_Fields
                Dim struct_Field_7 As New CLS_Template_Fields
                Dim struct_Field_8 As New CLS_Template_Fields

                ' Left column at X=5, rows at Y=5, 25, 45 and 65.
                struct_Field_1.Coord_X = 5
                struct_Field_1.Coord_Y = 5
                struct_Field_1.Description = TF_DESC_INT_COD_GLU
                struct_Field_1.FieldName = TF_NOME_INTESTAZIONE
                struct_Field_1.FieldType = TF_NOME_TIPO_ALFA
                ' Fields 1 to 4 are mandatory text fields; fields 5 to 8 are optional categories.
                struct_Field_1.isMandatory = True
                struct_Field_1.Length = 50
                struct_Field_1.Letter = String.Empty
                struct_Field_1.Read_Only = False
                struct_Field_1.SectionType = "E"c
                struct_Field_1.TabIndex = 0
                L_coll_Template_FieldCollection.Add(struct_Field_1)

                struct_Field_2.Coord_X = 5
                struct_Field_2.Coord_Y = 25
                struct_Field_2.Description = TF_DESC_NOME_CODICE_INTERNO
                struct_Field_2.FieldName = TF_NOME_NOME_CODICE_INTERNO
                struct_Field_2.FieldType = TF_NOME_TIPO_ALFA
                struct_Field_2.isMandatory = True
                struct_Field_2.Length = 50
                struct_Field_2.Letter = String.Empty
                struct_Field_2.Read_Only = False
                struct_Field_2.SectionType = "E"c
                struct_Field_2.TabIndex = 4
                L_coll_Template_FieldCollection.Add(struct_Field_2)

                struct_Field_3.Coord_X = 5
                struct_Field_3.Coord_Y = 45
                struct_Field_3.Description = TF_DESC_NOME_RAGI_SOCIA
                struct_Field_3.FieldName = TF_NOME_NOME_RAGI_SOCIA
                ' Long text type with Length 250, as in field 4. The other text fields use the
                ' short type with Length 50.
                struct_Field_3.FieldType = TF_NOME_TIPO_ALFA_LONG
                struct_Field_3.isMandatory = True
                struct_Field_3.Length = 250
                struct_Field_3.Letter = String.Empty
                struct_Field_3.Read_Only = False
                struct_Field_3.SectionType = "E"c
                struct_Field_3.TabIndex = 8
                L_coll_Template_FieldCollection.Add(struct_Field_3)


                struct_Field_4.Coord_X = 5
                struct_Field_4.Coord_Y = 65
                struct_Field_4.Description = TF_DESC_NOME_RAGI_SOCIA_EXT
                struct_Field_4.FieldName = TF_NOME_NOME_RAGI_SOCIA_EXT
                struct_Field_4.FieldType = TF_NOME_TIPO_ALFA_LONG
                struct_Field_4.isMandatory = True
                struct_Field_4.Length = 250
                struct_Field_4.Letter = String.Empty
                struct_Field_4.Read_Only = False
                struct_Field_4.SectionType = "E"c
                struct_Field_4.TabIndex = 12
                L_coll_Template_FieldCollection.Add(struct_Field_4)

                ' Right column at X=305, starting again from Y=5.
                struct_Field_5.Coord_X = 305
                struct_Field_5.Coord_Y = 5
                struct_Field_5.Description = TF_CATEG_SERV_DES
                struct_Field_5.FieldName = TF_CATEG_SERV_NOME
                struct_Field_5.FieldType = TF_NOME_TIPO_CATEG
                struct_Field_5.isMandatory = False
                struct_Field_5.Length = 50
                ' The category Letter constant is set only on category-type fields.
                struct_Field_5.Letter = TF_CATEG_SERV_LETTERA
                struct_Field_5.Read_Only = False ' Enabled
                struct_Field_5.SectionType = "E"c
                struct_Field_5.TabIndex = 16
                L_coll_Template_FieldCollection.Add(struct_Field_5)

                struct_Field_6.Coord_X = 305
                struct_Field_6.Coord_Y = 25
                struct_Field_6.Description = TK_CAT_OGG_COL_DES
                struct_Field_6.FieldName = TK_CAT_OGG_COL_NOME
                struct_Field_6.FieldType = TF_NOME_TIPO_CATEG
                struct_Field_6.isMandatory = False
                struct_Field_6.Length = 50
                struct_Field_6.Letter = TK_CAT_OGG_COL_LETTERA
                struct_Field_6.Read_Only = False
                struct_Field_6.SectionType = "E"c
                struct_Field_6.TabIndex = 20
                L_coll_Template_FieldCollection.Add(struct_Field_6)

                struct_Field_7.Coord_X = 305
                struct_Field_7.Coord_Y = 45
                struct_Field_7.Description = TK_SOTTO_CAT_MT_DES
                struct_Field_7.FieldName = TK_SOTTO_CAT_MT_NOME
                struct_Field_7.FieldType = TF_NOME_TIPO_CATEG
                struct_Field_7.isMandatory = False
                struct_Field_7.Length = 50
                struct_Field_7.Letter = TK_SOTTO_CAT_MT_LETTERA
                struct_Field_7.Read_Only = False
                struct_Field_7.SectionType = "E"c
                struct_Field_7.TabIndex = 24
                L_coll_Template_FieldCollection.Add(struct_Field_7)

                struct_Field_8.Coord_X = 305
                struct_Field_8.Coord_Y = 65
                struct_Field_8.Description = TK_CAT_AGG_DES
                struct_Field_8.FieldName = TK_CAT_AGG_NOME
                struct_Field_8.FieldType = TF_NOME_TIPO_CATEG
                struct_Field_8.isMandatory = False
                struct_Field_8.Length = 50
                struct_Field_8.Letter = TK_CAT_AGG_LETTERA
                struct_Field_8.Read_Only = False
                struct_Field_8.SectionType = "E"c
                struct_Field_8.TabIndex = 28
                L_coll_Template_FieldCollection.Add(struct_Field_8)

                ' Eight entries, in TabIndex order.
                Return L_coll_Template_FieldCollection
            Catch ex As Exception
                ' Console message and rethrow, as in the other factories. No partial result
                ' reaches the caller.
                System.Console.WriteLine("Errore Generico : " & ex.Message)
                Throw ex
            End Try
        End Function
    End Class




    ''' <summary>
    ''' Book with five mandatory text fields stacked in a single column.
    ''' </summary>
    Public Class CLS_IND_CONF_HIST01
        Inherits CLS_InternalBook
        ''' <summary>
        ''' "IND_CONF_HIST01" is copied three times in this class, like the other name literals.
        ''' </summary>
        Public Const m_BookName As String = "IND_CONF_HIST01"
        Public Shared Function getBookName() As String
            Return "IND_CONF_HIST01"
        End Function
        Public ReadOnly Property BookName As String
            Get
                Return "IND_CONF_HIST01"
            End Get
        End Property

        ''' <summary>
        ''' Builds five fields at X=5 with Y from 5 to 85 in steps of 20 and TabIndex from 0 to 16
        ''' in steps of 4. Insertion order equals tab order.
        ''' </summary>
        Public Shared Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
            Try
                Dim L_coll_Template_FieldCollection As New CLS_Template_Field_Collection
                Dim struct_Field_1 As New CLS_Template_Fields
                Dim struct_Field_2 As New CLS_Template_Fields
                Dim struct_Field_3 As New CLS_Template_Fields
                Dim struct_Field_4 As New CLS_Template_Fields
                Dim struct_Field_5 As New CLS_Template_Fields

                ' Every field of this book sits in the single column at X=5.
                struct_Field_1.Coord_X = 5
                struct_Field_1.Coord_Y = 5
                struct_Field_1.Description = TF_NOME_RAGIONE_SOCIALE_CONF
                struct_Field_1.FieldName = TF_NOME_ALFA_LIBERO
                struct_Field_1.FieldType = TF_NOME_TIPO_ALFA
                ' All five fields of this book are mandatory.
                struct_Field_1.isMandatory = True
                struct_Field_1.Length = 50
                struct_Field_1.Letter = String.Empty
                struct_Field_1.Read_Only = False
                struct_Field_1.SectionType = "E"c
                struct_Field_1.TabIndex = 0
                L_coll_Template_FieldCollection.Add(struct_Field_1)

                ' Second field; this name/description pair is the only one that differs from
                ' IND_CONF_HIST02.
                struct_Field_2.Coord_X = 5
                struct_Field_2.Coord_Y = 25
                struct_Field_2.Description = TF_DESC_NOME_RAGIONE_SOCIALE_SUP_CONF
                struct_Field_2.FieldName = TF_NOME_ALFA_LIBERO_2
                struct_Field_2.FieldType = TF_NOME_TIPO_ALFA
                struct_Field_2.isMandatory = True
                struct_Field_2.Length = 50
                struct_Field_2.Letter = String.Empty
                struct_Field_2.Read_Only = False
                struct_Field_2.SectionType = "E"c
                struct_Field_2.TabIndex = 4
                L_coll_Template_FieldCollection.Add(struct_Field_2)

                struct_Field_3.Coord_X = 5
                struct_Field_3.Coord_Y = 45
                struct_Field_3.Description = TF_DESC_NOME_RAGIONE_SOCIALE_2
                struct_Field_3.FieldName = TF_NOME_NOME_RAGIONE_SOCIALE_2
                ' Field 3 is the only one in this book using the long type with Length 250. The
                ' other four use the short type with 50.
                struct_Field_3.FieldType = TF_NOME_TIPO_ALFA_LONG
                struct_Field_3.isMandatory = True
                struct_Field_3.Length = 250
                struct_Field_3.Letter = String.Empty
                struct_Field_3.Read_Only = False
                struct_Field_3.SectionType = "E"c
                struct_Field_3.TabIndex = 8
                L_coll_Template_FieldCollection.Add(struct_Field_3)


                ' Fourth row at Y=65, TabIndex 12.
                struct_Field_4.Coord_X = 5
                struct_Field_4.Coord_Y = 65
                struct_Field_4.Description = TF_DESC_NOME_RAGIONE_SOCIALE
                struct_Field_4.FieldName = TF_NOME_NOME_RAGIONE_SOCIALE
                struct_Field_4.FieldType = TF_NOME_TIPO_ALFA
                struct_Field_4.isMandatory = True
                struct_Field_4.Length = 50
                struct_Field_4.Letter = String.Empty
                struct_Field_4.Read_Only = False ' Enabled
                struct_Field_4.SectionType = "E"c
                struct_Field_4.TabIndex = 12
                L_coll_Template_FieldCollection.Add(struct_Field_4)

                ' Fifth row at Y=85, i.e. 5+4*20, with TabIndex 16. Both values extend the same
                ' pattern as the rows above.
                struct_Field_5.Coord_X = 5
                struct_Field_5.Coord_Y = 85
                struct_Field_5.Description = TF_DESC_ALFA_LIBERO_4
                struct_Field_5.FieldName = TF_NOME_ALFA_LIBERO_4
                struct_Field_5.FieldType = TF_NOME_TIPO_ALFA
                struct_Field_5.isMandatory = True
                struct_Field_5.Length = 50
                struct_Field_5.Letter = String.Empty
                struct_Field_5.Read_Only = False
                struct_Field_5.SectionType = "E"c
                struct_Field_5.TabIndex = 16
                L_coll_Template_FieldCollection.Add(struct_Field_5)

                ' Five entries returned in tab order.
                Return L_coll_Template_FieldCollection
            Catch ex As Exception
                ' Message to the console, then the exception propagates unchanged to the caller.
                System.Console.WriteLine("Errore Generico : " & ex.Message)
                Throw ex
            End Try
        End Function
    End Class

    ''' <summary>
    ''' Book whose template matches IND_CONF_HIST01 except for the second field. Here it uses the
    ''' ALFA_LIBERO_3 name and description, where HIST01 uses ALFA_LIBERO_2 and a different
    ''' description constant.
    ''' </summary>
    Public Class CLS_IND_CONF_HIST02
        Inherits CLS_InternalBook
        ''' <summary>
        ''' "IND_CONF_HIST02" appears three times; keep the copies identical.
        ''' </summary>
        Public Const m_BookName As String = "IND_CONF_HIST02"
        Public Shared Function getBookName() As String
            Return "IND_CONF_HIST02"
        End Function
        Public ReadOnly Property BookName As String
            Get
                Return "IND_CONF_HIST02"
            End Get
        End Property

        ''' <summary>
        ''' Same single-column grid as HIST01: X=5, Y=5 to 85, TabIndex 0 to 16.
        ''' </summary>
        Public Shared Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
            Try
                Dim L_coll_Template_FieldCollection As New CLS_Template_Field_Collection
                Dim struct_Field_1 As New CLS_Template_Fields
                Dim struct_Field_2 As New CLS_Template_Fields
                Dim struct_Field_3 As New CLS_Template_Fields
                Dim struct_Field_4 As New CLS_Template_Fields
                Dim struct_Field_5 As New CLS_Template_Fields

                ' First field uses the same description and name constants as in IND_CONF_HIST01.
                struct_Field_1.Coord_X = 5
                struct_Field_1.Coord_Y = 5
                struct_Field_1.Description = TF_NOME_RAGIONE_SOCIALE_CONF
                struct_Field_1.FieldName = TF_NOME_ALFA_LIBERO
                struct_Field_1.FieldType = TF_NOME_TIPO_ALFA
                struct_Field_1.isMandatory = True
                struct_Field_1.Length = 50
                struct_Field_1.Letter = String.Empty
                struct_Field_1.Read_Only = False
                struct_Field_1.SectionType = "E"c
                struct_Field_1.TabIndex = 0
                L_coll_Template_FieldCollection.Add(struct_Field_1)

                ' This is the one field that differs from IND_CONF_HIST01. Its position, type,
                ' length and tab index are unchanged; only the name and description constants
                ' differ.
                struct_Field_2.Coord_X = 5
                struct_Field_2.Coord_Y = 25
                struct_Field_2.Description = TF_DESC_ALFA_LIBERO_3
                struct_Field_2.FieldName = TF_NOME_ALFA_LIBERO_3
                struct_Field_2.FieldType = TF_NOME_TIPO_ALFA
                struct_Field_2.isMandatory = True
                struct_Field_2.Length = 50
                struct_Field_2.Letter = String.Empty
                struct_Field_2.Read_Only = False
                struct_Field_2.SectionType = "E"c
                struct_Field_2.TabIndex = 4
                L_coll_Template_FieldCollection.Add(struct_Field_2)

                ' Long text field with Length 250, at the same position as in HIST01.
                struct_Field_3.Coord_X = 5
                struct_Field_3.Coord_Y = 45
                struct_Field_3.Description = TF_DESC_NOME_RAGIONE_SOCIALE_2
                struct_Field_3.FieldName = TF_NOME_NOME_RAGIONE_SOCIALE_2
                struct_Field_3.FieldType = TF_NOME_TIPO_ALFA_LONG
                struct_Field_3.isMandatory = True
                struct_Field_3.Length = 250
                struct_Field_3.Letter = String.Empty
                struct_Field_3.Read_Only = False
                struct_Field_3.SectionType = "E"c
                struct_Field_3.TabIndex = 8
                L_coll_Template_FieldCollection.Add(struct_Field_3)

                ' Short text field at Y=65, identical to field 4 of HIST01.
                struct_Field_4.Coord_X = 5
                struct_Field_4.Coord_Y = 65
                struct_Field_4.Description = TF_DESC_NOME_RAGIONE_SOCIALE
                struct_Field_4.FieldName = TF_NOME_NOME_RAGIONE_SOCIALE
                struct_Field_4.FieldType = TF_NOME_TIPO_ALFA
                struct_Field_4.isMandatory = True
                struct_Field_4.Length = 50
                struct_Field_4.Letter = String.Empty
                struct_Field_4.Read_Only = False ' Enabled
                struct_Field_4.SectionType = "E"c
                struct_Field_4.TabIndex = 12
                L_coll_Template_FieldCollection.Add(struct_Field_4)

                ' Fifth row at Y=85 with TabIndex 16.
                struct_Field_5.Coord_X = 5
                struct_Field_5.Coord_Y = 85
                struct_Field_5.Description = TF_DESC_ALFA_LIBERO_4
                struct_Field_5.FieldName = TF_NOME_ALFA_LIBERO_4
                struct_Field_5.FieldType = TF_NOME_TIPO_ALFA
                struct_Field_5.isMandatory = True
                struct_Field_5.Length = 50
                struct_Field_5.Letter = String.Empty
                struct_Field_5.Read_Only = False
                struct_Field_5.SectionType = "E"c
                struct_Field_5.TabIndex = 16
                L_coll_Template_FieldCollection.Add(struct_Field_5)

                ' Returns five entries.
                Return L_coll_Template_FieldCollection
            Catch ex As Exception
                ' Console message, then rethrow; nothing is returned on failure.
                System.Console.WriteLine("Errore Generico : " & ex.Message)
                Throw ex
            End Try
        End Function
    End Class

    ''' <summary>
    ''' Book with four mandatory long text fields in one column.
    ''' </summary>
    Public Class CLS_IND_CONF_HIST3
        Inherits CLS_InternalBook
        ''' <summary>
        ''' The literal is "IND_CONF_HIST3", with a single-digit suffix unlike HIST01 and HIST02.
        ''' Any lookup by name must use this exact string.
        ''' </summary>
        Public Const m_BookName As String = "IND_CONF_HIST3"
        Public Shared Function getBookName() As String
            Return "IND_CONF_HIST3"
        End Function
        Public ReadOnly Property BookName As String
            Get
                Return "IND_CONF_HIST3"
            End Get
        End Property

        ''' <summary>
        ''' Builds four fields at X=5, starting at Y=45 rather than 5. The column therefore fills
        ''' the grid rows at 45, 65, 85 and 105. Tab indexes are 8, 12, 16 and 18.
        ''' </summary>
        Public Shared Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
            Try
                Dim L_coll_Template_FieldCollection As New CLS_Template_Field_Collection
                Dim struct_Field_1 As New CLS_Template_Fields
                Dim struct_Field_2 As New CLS_Template_Fields
                Dim struct_Field_3 As New CLS_Template_Fields
                Dim struct_Field_4 As New CLS_Template_Fields

                ' The first field reuses the IND_AN_PROF name and description constants with the
                ' same Y=45 and TabIndex 8 that field has there.
                struct_Field_1.Coord_X = 5
                struct_Field_1.Coord_Y = 45
                struct_Field_1.Description = TF_DESC_NOME_RAGI_SOCIA
                struct_Field_1.FieldName = TF_NOME_NOME_RAGI_SOCIA
                ' Every field in this book uses the long alphanumeric type with Length 250.
                struct_Field_1.FieldType = TF_NOME_TIPO_ALFA_LONG
                struct_Field_1.isMandatory = True
                struct_Field_1.Length = 250
                struct_Field_1.Letter = String.Empty
                struct_Field_1.Read_Only = False
                struct_Field_1.SectionType = "E"c
                struct_Field_1.TabIndex = 8
                L_coll_Template_FieldCollection.Add(struct_Field_1)

                ' Second field at Y=65, TabIndex 12, again matching the slot the same constants
                ' occupy in IND_AN_PROF.
                struct_Field_2.Coord_X = 5
                struct_Field_2.Coord_Y = 65
                struct_Field_2.Description = TF_DESC_NOME_RAGI_SOCIA_EXT
                struct_Field_2.FieldName = TF_NOME_NOME_RAGI_SOCIA_EXT
                struct_Field_2.FieldType = TF_NOME_TIPO_ALFA_LONG
                struct_Field_2.isMandatory = True
                struct_Field_2.Length = 250
                struct_Field_2.Letter = String.Empty
                struct_Field_2.Read_Only = False
                struct_Field_2.SectionType = "E"c
                struct_Field_2.TabIndex = 12
                L_coll_Template_FieldCollection.Add(struct_Field_2)

                ' Row at Y=85. The FieldName comes from CAMPOLUNGO_DESCR_RICHIESTA, while the
                ' Description comes from a TF_ constant.
                struct_Field_3.Coord_X = 5
                struct_Field_3.Coord_Y = 85
                struct_Field_3.Description = TF_CAMPOLUNGO_DESCR_RICHIESTA
                struct_Field_3.FieldName = CAMPOLUNGO_DESCR_RICHIESTA
                struct_Field_3.FieldType = TF_NOME_TIPO_ALFA_LONG
                struct_Field_3.isMandatory = True
                struct_Field_3.Length = 250
                struct_Field_3.Letter = String.Empty
                struct_Field_3.Read_Only = False
                struct_Field_3.SectionType = "E"c
                struct_Field_3.TabIndex = 16
                L_coll_Template_FieldCollection.Add(struct_Field_3)

                ' Row at Y=105, i.e. 5+5*20. TabIndex 18 is only 2 after the previous field, while
                ' the earlier fields step by 4.
                struct_Field_4.Coord_X = 5
                struct_Field_4.Coord_Y = 105
                struct_Field_4.Description = TF_CAMPOLUNGO_NOTE
                ' The name constant CAMPOLUNGO_NOTE pairs with the TF_CAMPOLUNGO_NOTE description,
                ' the same pattern as the field above.
                struct_Field_4.FieldName = CAMPOLUNGO_NOTE
                struct_Field_4.FieldType = TF_NOME_TIPO_ALFA_LONG
                struct_Field_4.isMandatory = True
                struct_Field_4.Length = 250
                struct_Field_4.Letter = String.Empty
                struct_Field_4.Read_Only = False
                struct_Field_4.SectionType = "E"c
                struct_Field_4.TabIndex = 18
                L_coll_Template_FieldCollection.Add(struct_Field_4)

                ' Returns four entries, ordered by ascending TabIndex.
                Return L_coll_Template_FieldCollection
            Catch ex As Exception
                ' Console message and rethrow, as in every factory in this file.
                System.Console.WriteLine("Errore Generico : " & ex.Message)
                Throw ex
            End Try
        End Function
    End Class

#End Region

#End Region

End Namespace
