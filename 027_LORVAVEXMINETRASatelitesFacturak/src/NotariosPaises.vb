' Defines a data book named by m_BookName that has two string fields, NOTARIOPAIS and
' NOTARIOCIUDAD, and fills its header table with fixed code/description pairs. GetBookStructure
' builds the book's info and template, and pulls the field definitions from
' GetTemplateFieldCollection. FillHelpBook writes the seed rows only when the header table has no
' rows, so calling it again after the seed is in place writes nothing. GetorCreateHelp needs the
' book to be registered already with a positive Id. It then finds, or else saves, one help record
' that links the two fields to the book's header table.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.DataBase.Minetra
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.PROCNASA.EntityObjects

Public Class NotariosPaises
    ' Constants this class reads whose declarations the first commit lacks (each named for what it holds).
    Private Const FIELDSTRING As String = "FIELDSTRING"
    ''' <summary>
    ''' Template version stamped onto the template built in GetBookStructure.
    ''' </summary>
    Private m_sversion As String = "3.2.0.6"
    ''' <summary>
    ''' Book name, reused as the book's name and description, the template description, the dataset
    ''' name in FillHelpBook and the lookup key in GetorCreateHelp.
    ''' </summary>
    Public m_BookName As String = "NOTARIOPAS"

    ''' <summary>
    ''' Returns two field definitions stacked vertically (Y 25 and 45) in SECTION_E, tab order 1
    ''' then 2. Each field is 100 characters long and 112 wide. Only NOTARIOPAIS is mandatory.
    ''' </summary>
    Public Function GetTemplateFieldCollection() As CLS_Template_Field_Collection
        Dim m_field As CLS_Template_Fields
        Try
            Dim m_FieldCollection As New CLS_Template_Field_Collection


            Dim m_Fields As New CLS_Template_Fields
            m_field = New CLS_Template_Fields

            m_field.Coord_X = 5
            m_field.Coord_Y = 25
            m_field.Description = "NOTARIOPAIS"
            m_field.Documentation = "Notario al que se asignan las escrituras por Pais"
            m_field.FieldName = "NOTARIOPAIS"
            m_field.FieldType = FIELDSTRING
            m_field.Hide = False
            m_field.Length = 100
            ' The code field must be filled, while the city/description field below it is
            ' optional.
            m_field.isMandatory = True
            m_field.Letter = String.Empty
            m_field.Read_Only = False
            m_field.SectionType = SECTIONS.SECTION_E
            m_field.TabIndex = 1
            m_field.Width = 112

            m_FieldCollection.Add(m_field)

            m_field = New CLS_Template_Fields

            m_field.Coord_X = 5
            m_field.Coord_Y = 45
            m_field.Description = "NOTARIOCIUDAD"
            m_field.Documentation = "Notario al que se asignan las escrituras por Ciudad"
            m_field.FieldName = "NOTARIOCIUDAD"
            m_field.FieldType = FIELDSTRING
            m_field.Hide = False
            m_field.Length = 100
            m_field.isMandatory = False
            m_field.Letter = String.Empty
            m_field.Read_Only = False
            m_field.SectionType = SECTIONS.SECTION_E
            m_field.TabIndex = 2
            m_field.Width = 112

            m_FieldCollection.Add(m_field)

            Return m_FieldCollection
        Catch ex As Exception
            ' Rethrows with the message text only, so the original exception and its stack are not
            ' attached, unlike the wrapper in GetBookStructure.
            Throw New Exception(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Builds a module book whose name and description both equal m_BookName, plus a template that
    ''' carries the two fields and m_sversion. AssemblyName is passed through untouched to the
    ''' structure.
    ''' </summary>
    Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
        Dim m_BookStructure As CLS_BookStructure = Nothing
        Dim m_Book As CLS_BookInfo
        Dim m_template As CLS_Template
        Try

            m_Book = New CLS_BookInfo
            With m_Book
                .Description = m_BookName
                .IsForModule = True
                .Name = m_BookName
            End With

            m_template = New CLS_Template
            With m_template
                .Description = m_BookName
                .Fields = GetTemplateFieldCollection()
                .Version = m_sversion
            End With


            ' Created only after the fields are built, so any failure in
            ' GetTemplateFieldCollection lands in the Catch and the partial structure is never
            ' returned.
            m_BookStructure = New CLS_BookStructure(AssemblyName, m_Book, m_BookName, m_template)

        Catch ex As Exception
            ' Keeps the original exception as InnerException and prefixes a Spanish message.
            Throw New Exception(String.Format("Error al intentar crear la estructura del libro {0}", ex.Message), ex)
        End Try
        Return m_BookStructure
    End Function


    ''' <summary>
    ''' Returns True only when the seed rows were written. If the table is missing or already holds
    ''' rows, execution falls past the If blocks and VB returns the Boolean default, False.
    ''' </summary>
    Public Function FillHelpBook() As Boolean
        Try
            Dim m_Data As New CLS_BookDataset(m_BookName)
            Dim m_Helper As CLS_BookDataset
            m_Helper = m_Data
            If Not m_Helper Is Nothing Then
                ' An empty table is the only trigger for seeding, which keeps repeated calls from
                ' inserting the list twice.
                If Not m_Helper.HeaderTable Is Nothing AndAlso m_Helper.HeaderTable.Rows.Count = 0 Then
                    ' Each entry is "code; description". Some descriptions repeat under different
                    ' codes, and one entry has a blank description.
                    Dim m_rows As String() = {"VLAD-BUK-BOG; Bogota Colombia", "VLAD-BUK-CAN; Cancun Mexico", "VLAD-BUK-LEO; Leon Mexico", "VLAD-BUK-MER; Merida Mexico", "VLAD-BUK-MEX; Mexico Mexico", "VLAD-BUK-PAC; Pachuca Mexico", "VLAD-BUK-STG; Santiago Chile", "VLAD-BUK-TIJ; Tijuana Mexico", "VLAD-BUK-SOM; Soacha Colombia", "VLAD-BUK-SMR; Santa Marta Colombia", "KALA-BUK-MZ; Notario 01", "KALA-BUK-CTA; Notario 02", "KALA-BUK-BGA; Notario 03", "KALA-BUK-SNZ; Notario 04", "KALA-BUK-NBO; Notario 05", "KALA-BUK-NBG; Notario 06", "KALA-BUK-SMP; Notario 07", "KALA-BUK-CTC; Notario 08", "KALA-BUK-NBC; Notario 09", "KALA-BUK-CCL; Notario 10", "KALA-BUK-PER; Notario 11", "KALA-BUK-ORT; Notario 12", "KALA-BUK-AME; Notario 13", "LUZN-BUK-AME; Notario 13", "IMSS-BUK-PRE; Ciudad de Prescott" _
                     , "IMSS-BUK-TRC; Tucson AZ", "IMSS-BUK-ARL; Cliente 01", "IMSS-BUK-SFR; Cliente 02", "IMSS-BUK-LSV; Las Vegas", "IMSS-BUK-ITC; Cliente 03", "IMSS-BUK-EBC; Cliente 04", "IMSS-BUK-VUS; ", "IMSS-BUK-NMA; North Miami", "IMSS-BUK-MUS; Cliente 05", "IMSS-BUK-APR; Cliente 06", "IMSS-BUK-SEM; Cliente 07", "IMSS-BUK-MNE; Cliente 08", "IMSS-BUK-AMI; Cliente 09", "IMSS-BUK-MOI; Cliente 10", "IMSS-BUK-BNS; Cliente 11", "IMSS-BUK-ALF; Cliente 12", "IMSS-BUK-AXP; Cliente 13", "IMSS-BUK-EWI; Cliente 14", "IMSS-BUK-GCI; Cliente 15", "IMSS-BUK-JUZ; Cliente 16", "IMSS-BUK-LID; Cliente 17", "IMSS-BUK-MLV; Cliente 18", "IMSS-BUK-MAJ; Cliente 19", "IMSS-BUK-NAT; Cliente 20", "IMSS-BUK-PRN; Cliente 21", "IMSS-BUK-PLX; Cliente 22", "IMSS-BUK-SMC; Cliente 23", "IMSS-BUK-CRI; Conagua" _
                     , "IMSS-BUK-MER; Merida", "IMSS-BUK-FRI; Cliente 24", "IMSS-BUK-PPM; Cliente 25", "IMSS-BUK-TMP; Cliente 26", "IMSS-BUK-DBS; Cliente 27", "IMSS-BUK-FST; Cliente 28", "RGMX-BUK-ZAC; Notario 14", "LACA-BUK-PBL; Notario 15", "LACA-BUK-ALM; Notario 15", "LACA-BUK-AGD; Notario 16", "LACA-BUK-MEX; Notario 17", "LACA-BUK-GUA; Notario 18", "LACA-BUK-CJU; Notario 19", "LACA-BUK-JAL; Notario 20", "LACA-BUK-TAT; Notario 21", "LACA-BUK-CID; Notario 22", "LACA-BUK-MOL; Notario 22", "LACA-BUK-MON; Notario 23", "LACA-BUK-PUE; Notario 24", "LACA-BUK-TOL; Notario 25", "LACA-BUK-CAS; Notario 26", "LACA-BUK-SJM; Notario 27", "LACA-BUK-PLN; Notario 28", "LACA-BUK-MZO; Notario 28", "LACA-BUK-SJA; Notario 29", "LACA-BUK-TEP; Notario 30", "LACA-BUK-VRZ; Notario 30", "LACA-BUK-SAL; Notario 31", "LACA-BUK-CEL; Notario 31", "LACA-BUK-LEO; Notario 32" _
                     , "LACA-BUK-STG; Notario 33", "LACA-BUK-LPA; Notario 34", "LACA-BUK-CTM; Notario 34", "LACA-BUK-CCP; Notario 35", "LACA-BUK-TLN; Notario 36", "LACA-BUK-STR; Notario 22", "LACA-BUK-OAX; Notario 37", "INVS-BUK-ASV; Notario 38", "INVS-BUK-JLJ; Notario 39", "VLAD-BUK-EA; Notario 40", "PLPU-BUK-JA; Notario 41", "PLPU-BUK-JCS; Notario 42", "PLPU-BUK-JV; Notario 43", "PLPU-BUK-MG; Notario 44", "PLPU-BUK-MQ; Notario 45", "PLPU-BUK-OSP; Notario 46", "PLPU-BUK-PP; Notario 47", "PLPU-BUK-SVC; Notario 48", "PLPU-BUK-VKJ; Notario 49"}

                    For Each s As String In m_rows
                        Dim m_Row As DataRow
                        Dim m_RowText As String()
                        ' Per-row errors are swallowed, so a row that cannot be built or added is
                        ' dropped silently while the remaining rows still go in.
                        Try
                            m_Row = m_Helper.HeaderTable.NewRow()
                            ' The split does not trim, so "VLAD-BUK-BOG; Bogota Colombia" gives
                            ' "VLAD-BUK-BOG" and " Bogota Colombia" with a leading space. An entry
                            ' without ';' would fail on index 1 and be skipped by the inner Catch.
                            m_RowText = s.Split(";"c)
                            m_Row("NOTARIOPAIS") = m_RowText(0)
                            m_Row("NOTARIOCIUDAD") = m_RowText(1)
                            m_Helper.HeaderTable.Rows.Add(m_Row)
                        Catch ex As Exception
                        End Try
                    Next
                    ' A single Update after the loop persists all the rows that were added.
                    m_Helper.Update()
                    Return True
                End If
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns the Id of the NOTARIOPAIS help record. It returns 0 when the book is not found or
    ''' its Id is not positive, since m_hlpId is never assigned on those paths.
    ''' </summary>
    Public Function GetorCreateHelp() As Integer
        Dim m_Help As CLS_HELP
        Dim m_Hlpinf As CLS_TabEstInfo
        Dim m_Results As List(Of CLS_TabEstInfo)
        Dim m_bookinf As CLS_BookInfo
        Dim m_hlpId As Integer

        Try
            m_bookinf = New CLS_Book().GetBook(m_BookName)
            If Not m_bookinf Is Nothing Then
                If m_bookinf.Id > 0 Then
                    m_Help = New CLS_HELP
                    m_Hlpinf = New CLS_TabEstInfo
                    m_Hlpinf.Description = "NOTARIOPAIS"
                    ' The search filters on Description alone. With several matches, the first
                    ' one's Id is used.
                    m_Results = m_Help.FindBy(m_Hlpinf)
                    If Not m_Results Is Nothing AndAlso m_Results.Count > 0 Then
                        m_hlpId = m_Results(0).Id
                    Else
                        m_Hlpinf.Field1 = "NOTARIOPAIS"
                        m_Hlpinf.Field2 = "NOTARIOCIUDAD"
                        ' Links the help record to the book by Id; for example, book Id 42 gives
                        ' "BUC-ID-42".
                        m_Hlpinf.Code = "BUC-ID-" & m_bookinf.Id.ToString
                        m_Hlpinf.Header1 = "NOTARIOPAIS"
                        m_Hlpinf.Header2 = "NOTARIOCIUDAD"
                        ' The help reads its rows from the same header table that FillHelpBook
                        ' seeds.
                        m_Hlpinf.TableName = m_bookinf.HeaderTableName
                        ' The Id returned by Save becomes the result.
                        m_hlpId = m_Help.Save(m_Hlpinf)
                    End If
                End If
            End If
            Return m_hlpId
        Catch ex As Exception
            Throw ex
        End Try
    End Function
End Class
