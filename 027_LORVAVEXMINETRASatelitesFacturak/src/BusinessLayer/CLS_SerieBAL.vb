' Manages invoice series records. It saves a series together with the book it belongs to, picks a
' series for a client and document type, creates and checks encoded serial keys, and requests
' folios by email. It also checks folio ranges against a downloaded table or a web service,
' reports folio consumption, and builds the book, template, help and filter definitions for the
' series table. Many public methods hand straight to dq, while Save adds book creation and uses
' SetSerie to choose between insert and update. CreateResponseSerieFile and IsValidSerialKey share
' one key layout, eight values joined by '-' and passed through Codifica_ and Decodifica_, so a
' change to the order in one has to be mirrored in the other. GetHelpSerie and
' GetOrCreateSeriesRetencionesHelp need the series book to exist, and each creates its filter on
' first use.
Imports System.IO
Imports System.Windows.Forms
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace BusinessLayer
''' <summary>
''' Apart from dq, instances keep no state of their own; temp paths, the branch prefix and the CFD
''' version come from the global gSystemConfig and gGeneralConfig objects.
''' </summary>
Public Class CLS_SerieBAL

    ''' <summary>
    ''' Every database call made by this class goes through this one instance, and the
    ''' ConnectionString property below reads and writes its value.
    ''' </summary>
    Private dq As New CLS_SerieDAO

    Public Const TemplateVersion As String = "4.4.0.3"

    ''' <summary>
    ''' The value lives on dq, not on this class; Save also passes it to the book lookup and to
    ''' CreateBook, so set it before calling Save.
    ''' </summary>
    Public Property ConnectionString() As String
        Get
            Return dq.ConnectionString
        End Get
        Set(ByVal value As String)
            dq.ConnectionString = value
        End Set
    End Property

    ''' <summary>
    ''' IsValidSerialKey reads the first column of each returned row as a stored serial key; rows
    ''' whose key equals the STRING_EMPTY resource are skipped there.
    ''' </summary>
    Public Function VerifyIfExistSerialKey(ByVal SerialKey As String) As DataTable
        Return dq.VerifyIfExistSerialKey(SerialKey)
    End Function

    ''' <summary>
    ''' Returns whatever dq.Insert or dq.Update returns. The book is resolved first: a retention
    ''' series uses the fixed MDL_RETENCION name, and any other series uses the MDL_SERIE_KEY format
    ''' filled with its name. An existing book's id is copied into SerieInfo. If there is no book,
    ''' one is created, possibly after asking the user, and for Egreso operation types two header
    ''' fields of its template are hidden. CreateNewBook skips the question.
    ''' </summary>
    Public Function Save(ByVal SerieInfo As CLS_SerieInfo, Optional ByVal CreateNewBook As Boolean = False) As Integer
        Dim ModuleName As String

        Try


            If Not SerieInfo.IsRetencion Then

                ModuleName = String.Format(My.Resources.Tables.MDL_SERIE_KEY, SerieInfo.Serie)
            Else
                ModuleName = My.Resources.Text.MDL_RETENCION

            End If

            Dim BookId As Integer = 0

            ' GetBook works by name; a Nothing result and an id of zero both leave BookId at 0,
            ' which leads to creation below.
            Dim BookInfo As CLS_BookInfo = (New CLS_Book With {.ConnectionString = ConnectionString}).GetBook(ModuleName)

            If BookInfo IsNot Nothing Then
                BookId = BookInfo.Id
            End If

            Dim clsTemplate As CLS_Template

            If BookId <= 0 Then

                Dim Templates As DataTable = dq.GetSimpleSeriesTemplateTable
                ' The book is created without asking when there are no simple-series templates or
                ' when the caller forces it; the user is asked only when a template could be used
                ' instead.
                If Templates.Rows.Count <= 0 OrElse CreateNewBook Then

                    BookId = MOD_Funciones.CreateBook(ModuleName, String.Format(My.Resources.Text.CREATED_BOOK_MESSAGE, SerieInfo.Serie), True, False, 370, ConnectionString)
                Else
                    ' Yes creates the same default book as the branch above. No creates the book
                    ' from a template instead, so this branch makes Save depend on user
                    ' interaction.
                    If MessageBox.Show(My.Resources.Text.BOOK_NOT_EXISTS, My.Resources.Text.CONFIRM, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        BookId = MOD_Funciones.CreateBook(ModuleName, String.Format(My.Resources.Text.CREATED_BOOK_MESSAGE, SerieInfo.Serie), True, False, 370, ConnectionString)
                    Else

                        ' Only the first column of the first template row is read, as the template
                        ' id, and the template is typed as DETAILS.
                        clsTemplate = New CLS_Template With {.Id = Templates.Rows(0)(0), .TemplateType = CLS_TemplateInfo.eType.DETAILS}

                        BookId = MOD_Funciones.CreateBook(ModuleName, String.Format(My.Resources.Text.CREATED_BOOK_MESSAGE, SerieInfo.Serie), True, clsTemplate, False, ConnectionString)
                    End If
                End If

                ' SerieInfo.BookId and the template adjustments below are applied only when
                ' creation returned a positive id.
                If BookId > 0 Then

                    SerieInfo.BookId = BookId
                    Dim dqOper As New CLS_OperacionDAO
                    ' CheckFields runs with the module name only for a newly created book; reusing
                    ' an existing book skips it.
                    dqOper.CheckFields(ModuleName)

                    Dim clsTpoComproBal As New CLS_TipoComprobanteBAL
                    ' If GetTipoComprobante returns Nothing, reading TipoCfd on the next line
                    ' throws, and Save rethrows the exception.
                    Dim TpoComproInfo As CLS_TipoComprobanteInfo = clsTpoComproBal.GetTipoComprobante(SerieInfo.OperationType)

                    ' Only Egreso gets template adjustments; every other document type keeps the
                    ' template as it was created.
                    Select Case TpoComproInfo.TipoCfd

                        Case TypeCFD.Egreso

                            Dim eBookBal As New CLS_Book

                            Dim eBookInfo As CLS_BookInfo = eBookBal.GetBook(BookId)

                            If eBookInfo IsNot Nothing Then

                                Dim eBookTemplateFields As CLS_Template_Field_Collection

                                ' The field is looked up by name, section 'E' and the new book's
                                ' template. When found, it is hidden and made optional, so the
                                ' Egreso book no longer requires it.
                                eBookTemplateFields = CLS_Template_Fields.FindBy(New CLS_Template_Fields With {.FieldName = "CADENAORIGINALCP", .SectionType = "E"c, .TemplateId = eBookInfo.TemplateId})

                                If eBookTemplateFields IsNot Nothing AndAlso eBookTemplateFields.Count > 0 Then

                                    eBookTemplateFields(0).Hide = True
                                    eBookTemplateFields(0).isMandatory = False
                                    eBookTemplateFields(0).Save()
                                End If

                                ' The second field gets the same adjustment and is also moved to
                                ' letter F before it is saved.
                                eBookTemplateFields = CLS_Template_Fields.FindBy(New CLS_Template_Fields With {.FieldName = "RAZONSOCIALP", .SectionType = "E"c, .TemplateId = eBookInfo.TemplateId})

                                If eBookTemplateFields IsNot Nothing AndAlso eBookTemplateFields.Count > 0 Then

                                    eBookTemplateFields(0).Letter = "F"
                                    eBookTemplateFields(0).Hide = True
                                    eBookTemplateFields(0).isMandatory = False
                                    eBookTemplateFields(0).Save()
                                End If

                            End If

                    End Select

                End If
            Else
                ' An existing book is reused as it is: no field check or template change runs on
                ' this path.
                SerieInfo.BookId = BookId
            End If

            ' SetSerie receives SerieInfo ByRef. When a series with the same Serie name is stored,
            ' it copies the stored Id, BookId, NextFolio and folio list into SerieInfo, appends
            ' the new folio and returns True, so Update runs; the stored BookId replaces the one
            ' resolved above. Otherwise Id becomes 0 and Insert runs.
            If Not Me.SetSerie(SerieInfo) Then
                Return dq.Insert(SerieInfo)
            Else
                Return dq.Update(SerieInfo)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function


    Public Function GetSeriesBySerie(ByVal SerieName As String) As CLS_SerieInfo
        Return dq.GetSerieBySerie(SerieName)
    End Function

    ''' <summary>
    ''' Same lookup, but the connection string given by the caller is passed through instead of the
    ''' one set on this object.
    ''' </summary>
    Public Function GetSeriesBySerie(ByVal SerieName As String, ByVal connectionString_ As String) As CLS_SerieInfo
        Return dq.GetSerieBySerie(SerieName, connectionString_)
    End Function

    ''' <summary>
    ''' The Boolean result from dq is not passed on; the Sub returns nothing either way.
    ''' </summary>
    Public Sub UpdateGeneraISHFieldFromTable()
        Dim result As Boolean = dq.UpdateGeneraISHFieldFromTable()
    End Sub

    ''' <summary>
    ''' As above, the caller gets no result from dq.
    ''' </summary>
    Public Sub DeleteUnnecessaryFieldsFromTemplate()
        Dim result As Boolean = dq.DeleteUnnecessaryFieldsFromTemplate()
    End Sub


    ''' <summary>
    ''' Hands the caller's CLS_SqlCommandWithTransaction to dq, for callers that are already working
    ''' inside a transaction.
    ''' </summary>
    Public Function GetSeriesBySerieWithTransact(ByVal SerieName As String, ByVal CLS_SqlCommandWithTransaction As PROCNASA.DataAccess.CLS_SqlCommandWithTransaction) As CLS_SerieInfo
        Return dq.GetSerieBySerie(SerieName, CLS_SqlCommandWithTransaction)
    End Function

    Public Function GetSeriesBySerieFolio(ByVal SerieName As String, FolioNumber As Integer) As CLS_SerieInfo
        Return dq.GetSerieBySerieFolio(SerieName, FolioNumber)
    End Function

    ''' <summary>
    ''' Picks a series name from the branch prefix in gSystemConfig and from the number formed by
    ''' the first two characters of CodeClient, then loads that series with FolioNumber. Ingreso
    ''' documents use one family of names and every other TypeCFD uses the R family. Returns Nothing
    ''' when the prefix matches no case, when no range matches, or for BR with a non-Ingreso type.
    ''' </summary>
    Public Function GetSerieByCodeClient(ByVal CodeClient As String, ByVal TypeDocument As TypeCFD, ByVal FolioNumber As Integer) As CLS_SerieInfo
        Dim PrefijoLocal As String

        Dim SerieInfo As CLS_SerieInfo = Nothing

        Try

            ' Val reads leading digits and stops at the first other character. For example, '35…'
            ' gives 35, '7A' gives 7, and a code starting with letters gives 0, which falls in the
            ' lowest range. A leading minus gives a negative number that matches no range.
            Dim numClientePorRFC As Integer = Val(Mid(CodeClient, 1, 2))

            If TypeDocument = TypeCFD.Ingreso Then

                Select Case MOD_General.gSystemConfig.SucursalPrefix
                    Case "FT"

                        '-> GS-A,-> GS-B, y -> GS-C
                        Select Case numClientePorRFC
                            ' FT example: a code starting '35' gives 35, which lies in 30 To 49,
                            ' so GS-B is loaded; every value from 50 up goes to GS-C.
                            Case 0 To 29
                                SerieInfo = dq.GetSerieBySerieFolio("GS-A", FolioNumber)
                            Case 30 To 49
                                SerieInfo = dq.GetSerieBySerieFolio("GS-B", FolioNumber)
                            Case Is >= 50
                                SerieInfo = dq.GetSerieBySerieFolio("GS-C", FolioNumber)
                        End Select

                    Case "MD"

                        '-> MDA y -> MDB
                        Select Case numClientePorRFC
                            ' MD splits at 30/31 instead of 29/30: a code starting '30' goes to
                            ' MDA here, but under FT or DIFF it goes to the B series.
                            Case 0 To 30
                                SerieInfo = dq.GetSerieBySerieFolio("MDA", FolioNumber)
                            Case 31 To 99
                                SerieInfo = dq.GetSerieBySerieFolio("MDB", FolioNumber)
                        End Select

                    Case "DIFF"

                        '-> DIFA, -> DIFB, y -> DIFC
                        Select Case numClientePorRFC
                            Case 0 To 29
                                SerieInfo = dq.GetSerieBySerieFolio("DIFA", FolioNumber)
                            Case 30 To 49
                                SerieInfo = dq.GetSerieBySerieFolio("DIFB", FolioNumber)
                            Case Is >= 50
                                SerieInfo = dq.GetSerieBySerieFolio("DIFC", FolioNumber)
                        End Select

                    Case "BR"

                        Select Case numClientePorRFC
                            ' BR uses one series for every two-digit value.
                            Case 0 To 99
                                SerieInfo = dq.GetSerieBySerieFolio("BR", FolioNumber)
                        End Select

                End Select

            Else

                ' Non-Ingreso documents use the same thresholds per prefix with the R series
                ' names; BR has no case here, so it returns Nothing.
                Select Case MOD_General.gSystemConfig.SucursalPrefix
                    Case "FT"

                        '-> FTRA, -> FTRB, y -> FTRC
                        Select Case numClientePorRFC
                            Case 0 To 29
                                SerieInfo = dq.GetSerieBySerieFolio("FTRA", FolioNumber)
                            Case 30 To 49
                                SerieInfo = dq.GetSerieBySerieFolio("FTRB", FolioNumber)
                            Case Is >= 50
                                SerieInfo = dq.GetSerieBySerieFolio("FTRC", FolioNumber)
                        End Select

                    Case "MD"

                        '-> MDRA y -> MDRB
                        Select Case numClientePorRFC
                            Case 0 To 30
                                SerieInfo = dq.GetSerieBySerieFolio("MDRA", FolioNumber)
                            Case 31 To 99
                                SerieInfo = dq.GetSerieBySerieFolio("MDRB", FolioNumber)
                        End Select

                    Case "DIFF"

                        '-> DIFRA, -> DIFRB, y -> DIFRC
                        Select Case numClientePorRFC
                            Case 0 To 29
                                SerieInfo = dq.GetSerieBySerieFolio("DIFRA", FolioNumber)
                            Case 30 To 49
                                SerieInfo = dq.GetSerieBySerieFolio("DIFRB", FolioNumber)
                            Case Is >= 50
                                SerieInfo = dq.GetSerieBySerieFolio("DIFRC", FolioNumber)
                        End Select

                End Select
            End If

            Return SerieInfo
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function GetSeries() As List(Of CLS_SerieInfo)
        Return dq.GetSeries()
    End Function

    ''' <summary>
    ''' Loads every series and scans them; when several share BookId, the last one in the list wins.
    ''' Any exception, including one from the load, becomes a Nothing result.
    ''' </summary>
    Public Function GetSerieByBookId(BookId As Integer) As CLS_SerieInfo
        Try
            Dim filterSingleInstanceEntityObject As CLS_SerieInfo = New CLS_SerieInfo
            Dim series As New List(Of CLS_SerieInfo)

            series = dq.GetSeries

            For Each serie In series

                If serie.BookId = BookId Then

                    filterSingleInstanceEntityObject = serie

                End If

            Next

            Return If(filterSingleInstanceEntityObject IsNot Nothing, filterSingleInstanceEntityObject, Nothing)
        Catch
            Return Nothing
        End Try
    End Function

    Public Function GetSeriesComprobantes() As List(Of CLS_SerieInfo)

        Return dq.GetSeriesComprobantes()

    End Function

    Public Function GetSerie(ByVal Id As Integer) As CLS_SerieInfo
        Return dq.GetSerie(Id)
    End Function

    ''' <summary>
    ''' FolioNumber is a String here, unlike the Integer taken by GetSeriesBySerieFolio; Re_Timbrar
    ''' is passed through unchanged.
    ''' </summary>
    Public Function GetSerieFolio(ByVal SerieName As String, ByVal FolioNumber As String, ByVal Transaction As PROCNASA.DataAccess.CLS_SqlCommandWithTransaction, Optional ByVal Re_Timbrar As Boolean = False) As CLS_SerieInfo
        Return dq.GetSerieFolio(SerieName, FolioNumber, Transaction, Re_Timbrar)
    End Function

    Public Function GetSeriesTable() As DataTable
        Return dq.GetSeriesTable()
    End Function

    ''' <summary>
    ''' dq.RestartProject runs only when CLS_Project.BackupCanBeDone reports True for the global
    ''' server, user and database settings; its result is then returned.
    ''' </summary>
    Public Function RestartSeries() As Integer

        Try

            If New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project().BackupCanBeDone(PROCNASA.GLOBAL.CONFIG.Server, PROCNASA.GLOBAL.CONFIG.Username, PROCNASA.GLOBAL.CONFIG.Password, PROCNASA.GLOBAL.CONFIG.DbSystem, PROCNASA.GLOBAL.CONFIG.DbPass, PROCNASA.GLOBAL.CONFIG.DbEstuder) Then
                Return dq.RestartProject()
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function GetSeriesDetailsTable() As DataTable
        Return dq.GetSeriesDetailsTable()
    End Function

    Public Function GetSeriesListadoTable() As DataTable
        ' Despite the method's name, the data comes from dq.GetFoliosListadoSAT.
        Return dq.GetFoliosListadoSAT()
    End Function

    Public Function SetNextFolio(ByVal SerieInfo As CLS_SerieInfo) As Integer
        dq.SetNextFolio(SerieInfo)
    End Function

    Public Function SetNextFolio(ByVal SerieInfo As CLS_SerieInfo, ByVal CLS_SQLCommandWithTransaction As PROCNASA.DataAccess.CLS_SqlCommandWithTransaction) As Integer
        dq.SetNextFolio(SerieInfo, CLS_SQLCommandWithTransaction)
    End Function

    Public Function GetSeriesReciboNET() As List(Of CLS_SerieInfo)
        Return dq.GetSeriesReciboNET()
    End Function

    ''' <summary>
    ''' NextFolio is a Long here but an Integer in the transactional variant below.
    ''' </summary>
    Public Function SetNextFolioTo(ByVal SerieInfo As CLS_SerieInfo, ByVal NextFolio As Long) As Integer
        dq.SetNextFolioTo(SerieInfo, NextFolio)
    End Function

    Public Function SetNextFolioToWithTransact(ByVal SerieInfo As CLS_SerieInfo, ByVal NextFolio As Integer, ByVal CLS_SQLCommandWithTransaction As PROCNASA.DataAccess.CLS_SqlCommandWithTransaction) As Integer
        dq.SetNextFolioTo(SerieInfo, NextFolio, CLS_SQLCommandWithTransaction)
    End Function


    ''' <summary>
    ''' Writes the series data as an XML-formatted text file named after the RFC in the temp
    ''' directory. The file is mailed as an attachment, with an HTML summary, to the support address
    ''' from resources using the client configuration's SMTP settings, and then deleted. Returns 1
    ''' after sending; a Nothing SerieInfo skips everything and returns the default 0.
    ''' </summary>
    Public Function SendFoliosRequest(ByVal SerieInfo As CLS_SerieInfo) As Integer

        Try


            If SerieInfo IsNot Nothing Then

                ' Every NewLine sequence is removed from the full path, so an Rfc ending in a line
                ' break still yields a file name ending in _RequestFolio.txt.
                Dim TmpFileName As String = Replace(gSystemConfig.TempDirectory + SerieInfo.Rfc + "_RequestFolio.txt", System.Environment.NewLine, String.Empty)

                Dim EstuderConfiguration As CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo = New CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration().GetConfig()

                Dim DestinationEmail = {My.Resources.Text.EM_SUPPORT}
                Dim Attachments = {TmpFileName}

                ' The directory has to exist before the StreamWriter below opens the file.
                If Not Directory.Exists(gSystemConfig.TempDirectory) Then
                    Directory.CreateDirectory(gSystemConfig.TempDirectory)
                End If


                ' Company data is read up front; its RazonSocial goes into the email body.
                Dim GeneradoInfo As CLS_CompaniaInfo = New CLS_CompaniaBAL().GetCompaniaInfo


                ' Each line comes from a resource format filled with one series value. The RFC is
                ' trimmed and passed through XMLScape; the other values are inserted as they are.
                Dim strXML As New System.Text.StringBuilder(My.Resources.Text.XML_VERSION)
                strXML.AppendLine()
                strXML.Append(My.Resources.Text.XML_HEADER)
                strXML.AppendLine()
                strXML.AppendFormat(My.Resources.Text.XML_EMISORRFC, PROCNASA.BusinessLayer.CLS_Xml.XMLScape(SerieInfo.Rfc.ToString.Trim))
                strXML.AppendLine()
                strXML.AppendFormat(My.Resources.Text.XML_SERIE, SerieInfo.Serie)
                strXML.AppendLine()
                strXML.AppendFormat(My.Resources.Text.XML_NUMAPROBACION, SerieInfo.ApprovalNumber.ToString)
                strXML.AppendLine()
                strXML.AppendFormat(My.Resources.Text.XML_ANIOAPROBACION, SerieInfo.ApprovalYear.ToString)
                strXML.AppendLine()
                strXML.AppendFormat(My.Resources.Text.XML_NUMFOLIOINICIAL, SerieInfo.FirstFolio.ToString)
                strXML.AppendLine()
                strXML.AppendFormat(My.Resources.Text.XML_NUMFOLIOFINAL, SerieInfo.FirstFolio)
                strXML.AppendLine()
                strXML.AppendFormat(My.Resources.Text.XML_NUMFOLIOFINAL, SerieInfo.LastFolio)
                strXML.AppendLine()
                strXML.AppendFormat(My.Resources.Text.XML_MESSAGEKEYFORMAT, SerieInfo.SerialKey)
                strXML.AppendLine()
                strXML.Append(My.Resources.Text.XML_ENDHEADER)

                ' The writer is closed before the email step, so the text is flushed to disk by
                ' the time the file is attached.
                Dim writter As StreamWriter = New StreamWriter(TmpFileName)
                writter.WriteLine(strXML)
                writter.Close()

                Try

                    Dim TextBody As New System.Text.StringBuilder()

                    TextBody.AppendLine(String.Format(My.Resources.Text.HTML_REQUEST_FOLIOS_BEGIN, My.Resources.Text.CSS_STYLE))
                    TextBody.AppendLine(String.Format(My.Resources.Text.HTML_REQUEST_FOLIOS_COMPANY, GeneradoInfo.RazonSocial, My.Resources.Text.CSS_STYLE))
                    TextBody.AppendLine(String.Format(My.Resources.Text.HTML_REQUEST_FOLIOS_DATA, "RFC:", SerieInfo.Rfc, My.Resources.Text.CSS_STYLE))
                    TextBody.AppendLine(String.Format(My.Resources.Text.HTML_REQUEST_FOLIOS_DATA, "Serie:", SerieInfo.Serie, My.Resources.Text.CSS_STYLE))
                    TextBody.AppendLine(String.Format(My.Resources.Text.HTML_REQUEST_FOLIOS_DATA, "AÑO APROBACION:", SerieInfo.ApprovalYear, My.Resources.Text.CSS_STYLE))
                    TextBody.AppendLine(String.Format(My.Resources.Text.HTML_REQUEST_FOLIOS_DATA, "NO. APROBACION:", SerieInfo.ApprovalNumber, My.Resources.Text.CSS_STYLE))
                    TextBody.AppendLine(String.Format(My.Resources.Text.HTML_REQUEST_FOLIOS_DATA, "FOLIO AUTORIZADO:", SerieInfo.FirstFolio, My.Resources.Text.CSS_STYLE))
                    TextBody.AppendLine(String.Format(My.Resources.Text.HTML_REQUEST_FOLIOS_DATA, "Última Asignación de Folios:", SerieInfo.LastFolio, My.Resources.Text.CSS_STYLE))
                    ' Attachments holds the path written above, so the file still has to exist at
                    ' this point.
                    PROCNASA.BusinessLayer.CLS_Email.SendEmailMessage(EstuderConfiguration.SmtpServer, EstuderConfiguration.SmtpPort, EstuderConfiguration.SmtpLogin, EstuderConfiguration.SmtpPass, My.Resources.Text.DEFAULT_USER_EMAIL, My.Resources.Text.EBOOK_INTERNAL_BOOK_NAME, DestinationEmail, My.Resources.Text.SUBJECT_FOLIOS_REQUEST, TextBody.ToString, False, True, Attachments, EstuderConfiguration.SmtpSSL)

                Catch ex As Exception

                    ' A send failure surfaces as a new exception carrying only the message text;
                    ' the delete below is then not reached, and the file stays in the temp
                    ' directory.
                    Throw New Exception(My.Resources.Text.ERROR_EMAIL_NOTIFICATION & ex.Message & My.Resources.Text.DOT_POINT)
                End Try

                ' A failed delete is ignored, so a request that was sent still returns 1.
                Try
                    'Borra el archivo del directorio temporal
                    File.Delete(TmpFileName)
                Catch
                End Try

                Return 1

            End If

        Catch ex As Exception
            Throw ex
        End Try


    End Function

    ''' <summary>
    ''' Builds the serial key for a series, stores it in SerieInfo.SerialKey (changing the caller's
    ''' object) and writes an XML-formatted response file holding the key, licence and project. The
    ''' file goes to FinalPath joined with FileName when FinalPath is given, otherwise to the temp
    ''' directory through the TEMP_FILE_PATH format, and the directory is created if missing.
    ''' Returns 1 when written, 0 when SerieInfo is Nothing.
    ''' </summary>
    Public Shared Function CreateResponseSerieFile(FileName As String, SerieInfo As CLS_SerieInfo, Optional idLicencia As Integer = 0, Optional idProyecto As Integer = 0, Optional FinalPath As String = "") As Integer

        Dim iReturn As Integer = 0
        Dim char_Separator As Char = "-"c

        Try

            If SerieInfo IsNot Nothing Then

                If Not String.IsNullOrEmpty(FinalPath) Then
                    Dim path As String = System.IO.Path.Combine(FinalPath, FileName).Replace(System.Environment.NewLine, String.Empty)
                    If Not Directory.Exists(FinalPath) Then Directory.CreateDirectory(FinalPath)
                    FileName = path
                Else
                    Dim path As String = Replace(String.Format(My.Resources.Text.TEMP_FILE_PATH, gSystemConfig.TempDirectory, FileName), System.Environment.NewLine, String.Empty)
                    If Not Directory.Exists(gSystemConfig.TempDirectory) Then
                        Directory.CreateDirectory(gSystemConfig.TempDirectory)
                    End If
                    FileName = path
                End If

                ' Key layout, read back by IsValidSerialKey:
                ' Rfc-Serie-ApprovalNumber-ApprovalYear-FirstFolio-LastFolio-idLicencia-idProyecto,
                ' for example R-A-12-2011-1-500-7-3. Because '-' is the separator, an Rfc or Serie
                ' containing '-' would shift the positions the validator compares.
                Dim keyUnhashed As String = SerieInfo.Rfc & char_Separator & SerieInfo.Serie & char_Separator & SerieInfo.ApprovalNumber.ToString & char_Separator & SerieInfo.ApprovalYear.ToString() & char_Separator & SerieInfo.FirstFolio.ToString & char_Separator & SerieInfo.LastFolio.ToString & char_Separator & idLicencia.ToString & char_Separator & idProyecto.ToString
                Dim key As String = PROCNASA.Funciones.Codifica_(keyUnhashed)

                ' Assigned before the XML is built, so the XML_MESSAGEKEYFORMAT line carries the
                ' encoded key.
                SerieInfo.SerialKey = key

                Dim decodedKey As String = PROCNASA.Funciones.Decodifica_(key)
                Dim strXML As New System.Text.StringBuilder(My.Resources.Text.XML_VERSION)
                strXML.AppendLine()
                strXML.Append(My.Resources.Text.XML_HEADER)
                strXML.AppendLine()
                ' Unlike SendFoliosRequest, the RFC is escaped without trimming, and the Serie is
                ' trimmed.
                strXML.AppendFormat(My.Resources.Text.XML_EMISORRFC, PROCNASA.BusinessLayer.CLS_Xml.XMLScape(SerieInfo.Rfc))
                strXML.AppendLine()
                strXML.AppendFormat(My.Resources.Text.XML_SERIE, SerieInfo.Serie.Trim)
                strXML.AppendLine()
                strXML.AppendFormat(My.Resources.Text.XML_NUMAPROBACION, SerieInfo.ApprovalNumber.ToString)
                strXML.AppendLine()
                strXML.AppendFormat(My.Resources.Text.XML_ANIOAPROBACION, SerieInfo.ApprovalYear.ToString)
                strXML.AppendLine()
                strXML.AppendFormat(My.Resources.Text.XML_NUMFOLIOINICIAL, SerieInfo.FirstFolio.ToString)
                strXML.AppendLine()
                strXML.AppendFormat(My.Resources.Text.XML_NUMFOLIOFINAL, SerieInfo.FirstFolio)
                strXML.AppendLine()
                strXML.AppendFormat(My.Resources.Text.XML_NUMFOLIOFINAL, SerieInfo.LastFolio)
                strXML.AppendLine()
                strXML.AppendFormat(My.Resources.Text.XML_MESSAGEKEYFORMAT, SerieInfo.SerialKey)
                strXML.AppendLine()
                strXML.AppendFormat(My.Resources.Text.XML_LICENCIA, idLicencia)
                strXML.AppendLine()
                strXML.AppendFormat(My.Resources.Text.XML_PROYECTO, idProyecto)
                strXML.AppendLine()
                strXML.Append(My.Resources.Text.XML_ENDHEADER)

                Dim writter As StreamWriter = New StreamWriter(FileName)
                writter.WriteLine(strXML)
                writter.Close()

                iReturn = 1

            End If

        Catch ex As Exception
            Throw ex
        End Try

        Return iReturn

    End Function

    ''' <summary>
    ''' Returns True when SerieInfo.SerialKey decodes to values matching the series and the local
    ''' licence, and False on a field or licence mismatch. It throws when the key duplicates a
    ''' stored key, when decoding fails, or when the project does not match. The duplicate check
    ''' runs first, over every row from VerifyIfExistSerialKey.
    ''' </summary>
    Public Function IsValidSerialKey(ByVal SerieInfo As CLS_SerieInfo) As Boolean

        Dim dt As DataTable
        Dim DecodedSerieAprobation As String
        Dim keyDecodedArr() As String
        Dim AttempedSerialKey As String = String.Empty
        Dim ex_ As Exception
        Const char_Separator As Char = "-"c
        Dim LicenseInfo As CoreFoundation.CHK_NET.EntityObjects.CLS_LocalLicenseInfo

        Try

            dt = VerifyIfExistSerialKey(SerieInfo.SerialKey)

            Dim dataRowCollection As System.Data.DataRowCollection = dt.Rows
            Dim currentDataRow As System.Data.DataRow

            For Each currentDataRow In dataRowCollection


                AttempedSerialKey = CStr(currentDataRow(0))

                Try
                    ' Both keys are decoded and compared with String.Compare's default rules,
                    ' which are culture-sensitive and case-sensitive; 0 means the decoded texts
                    ' are the same.
                    If AttempedSerialKey <> My.Resources.Text.STRING_EMPTY Then

                        Dim AttempedDecodedKey = PROCNASA.Funciones.Decodifica_(AttempedSerialKey)
                        Dim DecodedSerieAprobationKey = PROCNASA.Funciones.Decodifica_(SerieInfo.SerialKey)

                        If String.Compare(AttempedDecodedKey, DecodedSerieAprobationKey) = 0 Then
                            ' The Catch just below catches this exception and wraps it again, so
                            ' callers see it inside SERIE_APPROVATION_ERROR, just as they see a
                            ' decode failure.
                            Throw New Exception(My.Resources.Text.SERIE_APPROVATION_ALREADY_EXISTS)
                        End If

                    End If
                Catch ex As Exception
                    ex_ = ex

                    Throw New Exception(String.Format(My.Resources.Text.SERIE_APPROVATION_ERROR, ex_.Message, My.Resources.Text.CSS_STYLE))
                End Try

            Next 'Hay mas claves ?

            ' For this single RFC the key is not decoded: a fixed approval number, series name and
            ' last folio are written into the caller's SerieInfo, and True is returned.
            If (SerieInfo.Rfc = "ZZZ000101AB1") Then

                SerieInfo.ApprovalNumber = 1234
                SerieInfo.Serie = "Z8F32V"
                SerieInfo.LastFolio = 500

                Return True

            Else

                DecodedSerieAprobation = PROCNASA.Funciones.Decodifica_(SerieInfo.SerialKey)
                keyDecodedArr = DecodedSerieAprobation.Split(char_Separator)
                ' A key with fewer than seven parts cannot carry the six series values plus the
                ' licence, so it is rejected.
                If (keyDecodedArr.Length < 7) Then
                    Return False
                End If

                Dim LicenseBAL As New CoreFoundation.Chk_Net.BusinessLayer.CLS_LocalLicense()
                LicenseInfo = New CoreFoundation.CHK_NET.EntityObjects.CLS_LocalLicenseInfo

                ' The licence and project the key has to match come from the local licence record,
                ' not from SerieInfo.
                LicenseInfo = LicenseBAL.GetEntityObject

                If keyDecodedArr.Length > 0 Then

                    ' Parts 0 to 5 are trimmed and compared as text. Numbers are compared through
                    ' ToString, so a part reading 0500 does not match a LastFolio of 500.
                    If keyDecodedArr(0).Trim <> SerieInfo.Rfc.Trim Then Return False
                    If keyDecodedArr(1).Trim <> SerieInfo.Serie.Trim Then Return False
                    If keyDecodedArr(2).Trim <> SerieInfo.ApprovalNumber.ToString Then Return False
                    If keyDecodedArr(3).Trim <> SerieInfo.ApprovalYear.ToString Then Return False
                    If keyDecodedArr(4).Trim <> SerieInfo.FirstFolio.ToString Then Return False
                    If keyDecodedArr(5).Trim <> SerieInfo.LastFolio.ToString Then Return False


                    ' A licence mismatch shows both ids in a message box and returns False; part 7
                    ' is checked only after the licence matches.
                    If keyDecodedArr(6).Trim <> LicenseInfo.LicenseId.ToString Then
                        MessageBox.Show(My.Resources.Text.ERROR_LICENCIA & keyDecodedArr(6).Trim & My.Resources.Text.ERROR_LICENCIA_MESSAGE & LicenseInfo.LicenseId.ToString)
                        Return False
                    Else
                        ' The project part is compared as a number through CDbl, so '03' matches a
                        ' ProjectId of 3; a mismatch throws, and the outer Catch rethrows it.
                        If CDbl(keyDecodedArr(7).Trim) <> LicenseInfo.ProjectId Then Throw New Exception(String.Format(My.Resources.Text.PROJECT_ERROR_MESSAGE_FORMAT, keyDecodedArr(7).Trim, LicenseInfo.ProjectId))
                    End If
                Else

                    Return False


                End If
            End If


            Return True

        Catch ex As Exception

            Throw ex

        End Try

    End Function

    ''' <summary>
    ''' When a series with the same name exists, the first entry of SerieInfo.Folios is taken as the
    ''' folio being added, so Folios has to hold at least one item. In that case the stored Id,
    ''' BookId, NextFolio and folio list replace SerieInfo's, the new folio is appended, and True is
    ''' returned. When no such series exists, Id is set to 0 and False is returned, leaving
    ''' everything else for Insert.
    ''' </summary>
    Private Function SetSerie(ByRef SerieInfo As CLS_SerieInfo) As Boolean
        Dim ExistingSerie As CLS_SerieInfo
        Try
            ExistingSerie = dq.GetSerieBySerie(SerieInfo.Serie)
            If ExistingSerie IsNot Nothing Then

                Dim CurrentFolio As CLS_FoliosInfo = SerieInfo.Folios(0)
                SerieInfo.Id = ExistingSerie.Id
                SerieInfo.BookId = ExistingSerie.BookId
                SerieInfo.NextFolio = ExistingSerie.NextFolio
                SerieInfo.Folios = ExistingSerie.Folios
                SerieInfo.Folios.Add(CurrentFolio)
                Return True
            Else
                SerieInfo.Id = 0
                Return False

            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Passes the file path to the shared CLS_SerieDAO.CreateFolioSATDatabaseTables;
    ''' DownloadFoliosFromSAT calls this right after the download.
    ''' </summary>
    Public Function CreateFoliosSATDatabaseTables(completeLocalPath As String) As Boolean
        Return CLS_SerieDAO.CreateFolioSATDatabaseTables(completeLocalPath)
    End Function

    ''' <summary>
    ''' Returns an empty string when the folio falls inside a matching series range. Otherwise it
    ''' returns a resource message for the check that failed: no data for the RFC, no row matching
    ''' the filter, a different approval year, a different series name, or a folio out of range.
    ''' </summary>
    Public Function FoliosAreValidForSAT(ByVal emisorRFC As String, ByVal numAprobac As String, ByVal anioAprobac As String, serie As String, ByVal folio As Integer) As String

        Dim folActual As String = String.Empty
        Dim queryString As String
        Dim SerieRows As DataRow()
        Dim intCounter As Integer
        Dim foliosTable As DataTable = dq.GetFoliosSATbyRFC(emisorRFC)

        If foliosTable IsNot Nothing Then
            If foliosTable.Rows.Count > 0 Then
                ' The filter text comes from a resource format filled with the trimmed RFC,
                ' approval number, year and series, and DataTable.Select applies it.
                queryString = String.Format(My.Resources.Text.FOLIOS_BY_SERIE_SELECT_STRING, emisorRFC.Trim, numAprobac.Trim, anioAprobac.Trim, serie.Trim)
                SerieRows = foliosTable.Select(queryString)
                If SerieRows IsNot Nothing AndAlso SerieRows.Length > 0 Then

                    'Se leen las series
                    If SerieRows(0)(9).ToString.Trim = anioAprobac Then
                        ' Only the first row's column 9 was compared with anioAprobac, which is
                        ' not trimmed on the parameter side. Each row then needs column 1 equal to
                        ' the series and column 8 ≤ folio ≤ column 7. The first row that passes
                        ' returns an empty string; otherwise the message set by the last row
                        ' checked is returned. For example, folio 150 passes when columns 8 and 7
                        ' are 1 and 500, while folio 600 gives FOLIOS_MISMATCH.
                        For intCounter = 0 To SerieRows.Length - 1
                            If SerieRows(intCounter)(1).ToString.Trim = serie.Trim Then
                                'se verifica que el folio este dentro del rango de la serie
                                If Val(SerieRows(intCounter)(8).ToString) <= folio And Val(SerieRows(intCounter)(7).ToString) >= folio Then
                                    Return String.Empty
                                Else
                                    folActual = My.Resources.Text.FOLIOS_MISMATCH
                                End If
                            Else
                                folActual = My.Resources.Text.SERIE_NO_EXISTS
                            End If

                        Next
                    Else
                        folActual = My.Resources.Text.ANIO_NO_MATCH
                    End If

                Else
                    folActual = My.Resources.Text.FOLIOS_NO_EXISTS
                End If

            Else
                folActual = My.Resources.Text.FOLIOS_DATA_NO_FOUND
            End If
        Else
            folActual = My.Resources.Text.FOLIOS_DATA_NO_FOUND
        End If

        Return folActual

    End Function

    ''' <summary>
    ''' Creates a folder under the application startup path, downloads the remote file named in
    ''' resources into it with empty credentials, then builds the tables from that file. Returns
    ''' True or throws. A table-building failure is wrapped once with ERROR_DATABASE_SAT_CREATION
    ''' and again by the outer Catch, which also writes the final message to the console.
    ''' </summary>
    Public Function DownloadFoliosFromSAT() As Boolean
        Try


            Dim executionPath As String = String.Format(My.Resources.Text.APPLICATION_FOLDER, System.Windows.Forms.Application.StartupPath)
            Dim foliosPath As String = My.Resources.Text.COMPLEMEMENTARY_FOLDER
            ' The two parts are joined by plain concatenation, so the separator between them has
            ' to come from one of the two resource strings.
            Dim completeLocalPath As String = executionPath.Trim + foliosPath.Trim
            If Not Directory.Exists(completeLocalPath) Then Directory.CreateDirectory(completeLocalPath)

            Dim remoteFilePath As String = My.Resources.Text.FOLIOS_DB_ORIGIN_FILE
            Dim localFilePath As String = String.Format(My.Resources.Text.FOLIOS_DB_DESTINATION_FILE, completeLocalPath)

            PROCNASA.BusinessLayer.CLS_FTP.DownLoadFile(remoteFilePath, localFilePath, String.Empty, String.Empty)
            Try
                CreateFoliosSATDatabaseTables(localFilePath)
            Catch ex As Exception
                Throw New Exception(String.Format(My.Resources.Text.ERROR_DATABASE_SAT_CREATION, ex.Message))
            End Try

            Return True

        Catch ex As Exception
            Dim mMessage As String = String.Format(My.Resources.Text.ERROR_DATABASE_SAT_CREATION_DOWNLOAD, ex.Message)
            Console.WriteLine(mMessage)
            Throw New Exception(mMessage)
        End Try
    End Function

    Public Function SatFoliosTableExists() As Boolean
        Return dq.SatFoliosTableExists()
    End Function

    ''' <summary>
    ''' ActiveService is set from FacturakServiceActive first, then FoliosIsValid runs, and its
    ''' string is returned unchanged.
    ''' </summary>
    Public Function ValidateFoliosWebService(ByVal emisorRFC As String, ByVal numAprobac As String, ByVal anioAprobac As String, serie As String, ByVal folio As String) As String

        Dim FacturakService As New CLS_FacturakServiceProxy

        FacturakService.ActiveService = FacturakService.FacturakServiceActive()

        Return FacturakService.FoliosIsValid(emisorRFC, numAprobac, anioAprobac, serie, folio)



    End Function

    ''' <summary>
    ''' Sends a low-folio email once NextFolio passes 80% of LastFolio, unless the stored
    ''' notification date is already today, and then saves the current time in a project variable.
    ''' Returns True only after both the send and the save. Below the threshold, on an
    ''' already-notified day, or when sending or saving throws (the exception is swallowed), it
    ''' returns the default False.
    ''' </summary>
    Public Function NotifyCantidadFolios(ByVal NextFolio As Long, SerieInfo As CLS_SerieInfo, ByVal GeneralCfg As CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo) As Boolean

        ' Example: NextFolio 410 with LastFolio 500 gives 82, which is above 80, so the email goes
        ' out; NextFolio 400 gives exactly 80, and nothing is sent.
        If (NextFolio / SerieInfo.LastFolio) * 100 > 80 Then 'Si se han agotado mas del 80 del total de los folios

            Dim ProjectVariableBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_ProjectVariableBAL
            Dim SentMessageDateVariable As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ProjectVariableInfo
            Dim SentMessageDate As DateTime
            Dim CurrentDate As DateTime

            SentMessageDateVariable = ProjectVariableBAL.GetProjectVariable(My.Resources.Text.EBOOK_INTERNAL_BOOK_NAME, My.Resources.Text.EBOOK_GENERAL_SECTION, My.Resources.Text.EBOOK_FOLIOS_NOTIFICATION_DATE)
            If SentMessageDateVariable IsNot Nothing Then
                ' Only the date part is kept, so the check below compares calendar days.
                SentMessageDate = New Date(SentMessageDateVariable.FechaValue.Year, SentMessageDateVariable.FechaValue.Month, SentMessageDateVariable.FechaValue.Day)

            End If

            'Si sale valor nulo, o la ultima fecha de envio de correo con mensaje fue hace algun tiempo (dias), se envia otro correo
            If SentMessageDateVariable Is Nothing OrElse SentMessageDate <> New Date(Now.Year, Now.Month, Now.Day) Then

                Try

                    Dim GeneradoInfo As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL().GetCompaniaInfo
                    Dim DestinationEmails() As String = {GeneralCfg.AdministratorEmail, My.Resources.Text.MAIL_NOTIFICACION_FOLIOS}
                    ' The body reports LastFolio − NextFolio remaining folios, for example 500 −
                    ' 410 = 90. The recipients are the administrator and a fixed address from
                    ' resources, and the SMTP login also serves as the sender.
                    PROCNASA.BusinessLayer.CLS_Email.SendEmailMessage(GeneralCfg.SmtpServer, GeneralCfg.SmtpPort, GeneralCfg.SmtpLogin, GeneralCfg.SmtpPass, GeneralCfg.SmtpLogin, My.Resources.Text.SUBJECT_LISTA_EMPRESAS_NOTIFICACION, DestinationEmails, String.Format(My.Resources.Text.SUBJECT_FOLIOS_CONSUMIDOS, GeneradoInfo.NombreComercial), String.Format(My.Resources.Text.HTML_FOLIOS_CONSUMIDOS, SerieInfo.LastFolio - NextFolio), True, True, Nothing, GeneralCfg.SmtpSSL)


                    If SentMessageDateVariable Is Nothing Then
                        SentMessageDateVariable = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ProjectVariableInfo With {.ProgramName = My.Resources.Text.EBOOK_INTERNAL_BOOK_NAME, .SectionName = My.Resources.Text.EBOOK_GENERAL_SECTION, .VariableName = My.Resources.Text.EBOOK_FOLIOS_NOTIFICATION_DATE, .ValueType = My.Resources.Text.EBOOK_DATE_TYPE}
                    End If
                    ' Now is stored with its time of day, but only the date part is read back
                    ' above.
                    SentMessageDateVariable.FechaValue = Now

                    ProjectVariableBAL.Save(SentMessageDateVariable)
                    Return True
                Catch

                End Try

            End If

        End If

    End Function

    ''' <summary>
    ''' Loads gGeneralConfig on first use. For CFD 3.3 it returns one entry under the empty-string
    ''' key, holding consumed folios as a truncated percentage of purchased ones, and no entry when
    ''' nothing was purchased. For other versions it returns one entry per series, keyed by series
    ''' name.
    ''' </summary>
    Public Function GetPorcentajeFoliosConsumidos() As Hashtable
        Dim result As New Hashtable
        If IsNothing(gGeneralConfig) Then gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()

        If gGeneralConfig.CFDVersion = CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.F_3_3 Then

            Dim BalControlFolios As New CLS_FoliosControlBAL()
            Dim EntControlFolios As New CLS_FoliosControlInfo
            EntControlFolios = BalControlFolios.GetEntityObject()

            If EntControlFolios.FoliosComprados > 0R Then
                ' The 100R keeps the arithmetic in Double, so rounding happens only at the
                ' truncation; for example, 1 consumed of 3 purchased gives 33.33…, which truncates
                ' to 33.
                Dim porcentaje = Math.Truncate(EntControlFolios.FolioConsumidos * 100R / EntControlFolios.FoliosComprados)
                result.Add(String.Empty, porcentaje)

            End If
        Else
            Dim series As List(Of CLS_SerieInfo) = dq.GetSeries()
            If series IsNot Nothing AndAlso series.Count > 0 Then
                For Each currentSerie As CLS_SerieInfo In series
                    ' Each listed series is reloaded by Id before its folio numbers are read.
                    currentSerie = dq.GetSerie(currentSerie.Id)

                    ' Both the range and the consumed count are measured from FirstFolio:
                    ' FirstFolio 1, LastFolio 101 and NextFolio 51 give 50 of 100, so 50.
                    ' Hashtable.Add throws when two series share a name.
                    Dim numFoliosSerie As Integer = currentSerie.LastFolio - currentSerie.FirstFolio
                    Dim numFoliosConsumidos As Integer = currentSerie.NextFolio - currentSerie.FirstFolio
                    result.Add(currentSerie.Serie, Math.Truncate((numFoliosConsumidos * 100) / numFoliosSerie))
                Next
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' Describes the series book and its template in memory and returns them wrapped in a
    ''' CLS_BookStructure; nothing is saved here. Header fields use SECTION_DATA and detail fields
    ''' use SECTION_DETAIL, each with its own letter, tab index and position, with most stacked 20
    ''' units apart on Y. Any failure is written to the console and rethrown with
    ''' ERROR_SERIE_APPROVAL_STRU in front.
    ''' </summary>
    Public Function GetSeriesBookStructure(_AssemblyName As String) As CLS_BookStructure

        Dim BookFields As CLS_Template_Fields
        Dim BookInfo As CLS_BookInfo
        Dim FieldColl As CLS_Template_Field_Collection
        Dim ModuleName As String
        Dim Template As CLS_Template

        Try

            ModuleName = My.Resources.Tables.MDL_SERIE_KEY

            'Se crea  el objeto Libro
            BookInfo = New CLS_BookInfo
            ' The book starts at folio 1, and the current global user is recorded as its last
            ' user.
            BookInfo.ActualFolio = 1
            BookInfo.InitialFolio = 1
            BookInfo.LastUser = PROCNASA.GLOBAL.gUsuario.Login
            BookInfo.Name = My.Resources.Tables.MDL_SERIE_KEY
            BookInfo.Description = My.Resources.Text.TABLE_SERIE_APROBACION_DESCRIPTION
            BookInfo.Status = CLS_BookInfo.eStatus.ACTIVE
            BookInfo.IsForModule = True
            BookInfo.ModuleName = ModuleNames.CFD

            'Se crean los campos de la Plantilla
            FieldColl = New CLS_Template_Field_Collection

            'Se crea el campo de SERIE
            BookFields = New CLS_Template_Fields
            BookFields.Coord_X = 5
            BookFields.Coord_Y = 5
            BookFields.Description = My.Resources.Text.DETAIL_SERIE
            BookFields.Documentation = My.Resources.Text.DETAIL_SERIE
            BookFields.FieldName = My.Resources.Text.DETAIL_SERIE
            BookFields.FieldType = CLS_Template_Fields.eFieldType.STRING
            BookFields.isMandatory = True
            BookFields.Length = 20
            BookFields.Letter = String.Empty
            BookFields.Read_Only = False
            BookFields.SectionType = CLS_TemplateInfo.SECTION_DATA
            BookFields.TabIndex = 0
            BookFields.Width = 112
            FieldColl.Add(BookFields)

            'Se crea el campo del numero de aprobacion
            BookFields = New CLS_Template_Fields
            BookFields.Coord_X = 5
            BookFields.Coord_Y = 25
            BookFields.Description = My.Resources.Text.DETAIL_NUMERO_APROBACION
            BookFields.Documentation = My.Resources.Text.DETAIL_NUMERO_APROBACION_LONG
            ' This and several later field names come from My.Resources.Resources rather than
            ' My.Resources.Text.
            BookFields.FieldName = My.Resources.Resources.TABLE_SERIE_APROBATION_NUMBER
            BookFields.FieldType = CLS_Template_Fields.eFieldType.INTEGER
            BookFields.isMandatory = True
            BookFields.Length = 20
            BookFields.Letter = "A"
            BookFields.Read_Only = False
            BookFields.SectionType = CLS_TemplateInfo.SECTION_DETAIL
            BookFields.TabIndex = 5
            BookFields.Width = 112
            FieldColl.Add(BookFields)

            'Se crea el campo del año de aprobacion
            BookFields = New CLS_Template_Fields
            BookFields.Coord_X = 5
            BookFields.Coord_Y = 45
            BookFields.Description = My.Resources.Text.DETAIL_ANIO
            BookFields.Documentation = My.Resources.Text.DETAIL_ANIO
            BookFields.FieldName = My.Resources.Resources.TABLE_SERIE_APROBATION_YEAR
            BookFields.FieldType = CLS_Template_Fields.eFieldType.STRING
            BookFields.isMandatory = True
            BookFields.Length = 10
            BookFields.Letter = String.Empty
            BookFields.Read_Only = False
            BookFields.SectionType = CLS_TemplateInfo.SECTION_DETAIL
            BookFields.TabIndex = 10
            BookFields.Width = 112
            FieldColl.Add(BookFields)

            'Se crea el campo del folio inicial
            BookFields = New CLS_Template_Fields
            BookFields.Coord_X = 5
            BookFields.Coord_Y = 65
            BookFields.Description = My.Resources.Text.TABLE_SERIE_FOLIO_INITIAL
            BookFields.Documentation = My.Resources.Text.DETAIL_FOLIO_INICIAL
            BookFields.FieldName = My.Resources.Resources.TABLE_SERIE_FIRST_FOLIO
            BookFields.FieldType = CLS_Template_Fields.eFieldType.INTEGER
            BookFields.isMandatory = True
            BookFields.Letter = "B"
            BookFields.Read_Only = False
            BookFields.SectionType = CLS_TemplateInfo.SECTION_DETAIL
            BookFields.TabIndex = 15
            BookFields.Width = 112
            ' No Length is set for the first-folio field, unlike most of the others.
            FieldColl.Add(BookFields)

            'Se crea el campo del folio siguiente
            BookFields = New CLS_Template_Fields
            BookFields.Coord_X = 5
            BookFields.Coord_Y = 85
            BookFields.Description = My.Resources.Text.TABLE_SERIE_NEXT_FOLIO
            BookFields.Documentation = My.Resources.Text.DETAIL_FOLIO_SIGUIENTE
            BookFields.FieldName = My.Resources.Resources.TABLE_SERIE_NEXT_FOLIO
            BookFields.FieldType = CLS_Template_Fields.eFieldType.INTEGER
            BookFields.isMandatory = True
            BookFields.Letter = "C"
            BookFields.Read_Only = False
            BookFields.SectionType = CLS_TemplateInfo.SECTION_DATA
            BookFields.TabIndex = 20
            BookFields.Width = 112
            FieldColl.Add(BookFields)

            'Se crea el campo para definir la propiedad GeneraISH
            BookFields = New CLS_Template_Fields
            BookFields.Coord_X = 5
            BookFields.Coord_Y = 105
            BookFields.Description = My.Resources.Resources.TABLE_SERIE_GENERA_ISH
            BookFields.Documentation = My.Resources.Text.TABLE_SERIE_GENERA_ISH
            BookFields.FieldName = My.Resources.Resources.TABLE_SERIE_GENERA_ISH
            BookFields.FieldType = CLS_Template_Fields.eFieldType.INTEGER
            BookFields.isMandatory = True
            BookFields.Letter = "D"
            BookFields.Read_Only = False
            BookFields.SectionType = CLS_TemplateInfo.SECTION_DATA
            BookFields.TabIndex = 25
            BookFields.Width = 112
            FieldColl.Add(BookFields)

            'Se crea el campo de Fecha
            BookFields = New CLS_Template_Fields
            BookFields.Coord_X = 5
            BookFields.Coord_Y = 125
            BookFields.Description = My.Resources.Text.DETAIL_FECHA
            BookFields.Documentation = My.Resources.Text.TABLE_SERIE_DOC_DATE
            BookFields.FieldName = My.Resources.Resources.TABLE_SERIE_DOC_DATE
            BookFields.FieldType = CLS_Template_Fields.eFieldType.DATETIME
            BookFields.isMandatory = True
            BookFields.Read_Only = False
            BookFields.SectionType = CLS_TemplateInfo.SECTION_DATA
            BookFields.TabIndex = 29
            BookFields.Width = 112
            FieldColl.Add(BookFields)

            'Se crea el campo Clave serie
            BookFields = New CLS_Template_Fields
            BookFields.Coord_X = 5
            BookFields.Coord_Y = 145
            BookFields.Description = My.Resources.Text.TABLE_SERIE_SERIAL_KEY
            BookFields.Documentation = My.Resources.Text.TABLE_SERIE_DOC_KEY
            BookFields.FieldName = My.Resources.Resources.TABLE_SERIE_SERIAL_KEY
            BookFields.FieldType = CLS_Template_Fields.eFieldType.STRING
            BookFields.isMandatory = True
            BookFields.Length = 10
            BookFields.Letter = String.Empty
            BookFields.Read_Only = False
            BookFields.SectionType = CLS_TemplateInfo.SECTION_DETAIL
            BookFields.TabIndex = 30
            BookFields.Width = 112
            FieldColl.Add(BookFields)

            'Se crea el campo Serie de Retencion Asociada
            BookFields = New CLS_Template_Fields
            BookFields.Coord_X = 5
            BookFields.Coord_Y = 165
            BookFields.Description = My.Resources.Text.TABLE_SERIE_DEFAULT_RETENCION
            BookFields.Documentation = My.Resources.Text.TABLE_SERIE_DOC_RETENCION
            BookFields.FieldName = My.Resources.Resources.TABLE_SERIE_SERIE_RETENCION
            BookFields.FieldType = CLS_Template_Fields.eFieldType.INTEGER
            BookFields.isMandatory = True
            BookFields.Length = 10
            BookFields.Letter = String.Empty
            BookFields.Read_Only = False
            BookFields.SectionType = CLS_TemplateInfo.SECTION_DATA
            BookFields.TabIndex = 31
            ' This is the only field given a DefaultValue, '0'; it also has no Width.
            BookFields.DefaultValue = CStr(0)

            FieldColl.Add(BookFields)

            'FIN DE LOS CAMPOS DE LA SECCION DE ENCABEZADO

            'Se crea el campo Tipo de Comprobante
            BookFields = New CLS_Template_Fields
            ' Placed at X 20 on the same Y as the next-folio field, and it shares tab index 31
            ' with the retention field above.
            BookFields.Coord_X = 20
            BookFields.Coord_Y = 85
            BookFields.Description = My.Resources.TABLE_SERIE_TIPO_COMPROBANTE_COMPLETE
            BookFields.Documentation = My.Resources.TABLE_SERIE_TIPO_COMPROBANTE_COMPLETE
            BookFields.FieldName = My.Resources.TABLE_SERIE_TIPO_COMPROBANTE
            BookFields.FieldType = CLS_Template_Fields.eFieldType.INTEGER
            BookFields.isMandatory = True
            BookFields.Letter = "I"
            BookFields.Read_Only = False
            BookFields.SectionType = CLS_TemplateInfo.SECTION_DATA
            BookFields.TabIndex = 31
            BookFields.Width = 112
            FieldColl.Add(BookFields)

            'Se crea el campo Tipo de Comprobante del detalle
            BookFields = New CLS_Template_Fields
            BookFields.Coord_X = 5
            BookFields.Coord_Y = 85
            BookFields.Description = My.Resources.Text.TABLE_SERIE_TIPO_COMPROBANTE_SMALL
            BookFields.Documentation = My.Resources.Text.TABLE_SERIE_TIPO_COMPROBANTE_DOC
            BookFields.FieldName = My.Resources.Text.TABLE_SERIE_TIPO_COMPROBANTE
            BookFields.FieldType = CLS_Template_Fields.eFieldType.INTEGER
            BookFields.isMandatory = True
            BookFields.Letter = "E"
            BookFields.Read_Only = False
            BookFields.SectionType = CLS_TemplateInfo.SECTION_DETAIL
            BookFields.TabIndex = 32
            BookFields.Width = 112
            FieldColl.Add(BookFields)


            'Se crea el campo Factor
            BookFields = New CLS_Template_Fields
            BookFields.Coord_X = 5
            BookFields.Coord_Y = 105
            BookFields.Description = My.Resources.Text.TABLE_SERIE_FACTOR
            BookFields.Documentation = My.Resources.Text.TABLE_SERIE_FACTOR
            BookFields.FieldName = My.Resources.Text.TABLE_SERIE_FACTOR
            BookFields.FieldType = CLS_Template_Fields.eFieldType.INTEGER
            BookFields.isMandatory = True
            BookFields.Letter = "F"
            BookFields.Read_Only = False
            BookFields.SectionType = CLS_TemplateInfo.SECTION_DETAIL
            BookFields.TabIndex = 35
            BookFields.Width = 112
            FieldColl.Add(BookFields)


            'Se crea el campo Serie de Retencion del detalle
            BookFields = New CLS_Template_Fields
            BookFields.Coord_X = 5
            BookFields.Coord_Y = 145
            BookFields.Description = My.Resources.Text.TABLE_SERIE_SERIE_RETENCION
            BookFields.Documentation = My.Resources.Text.TABLE_SERIE_SERIE_RETENCION
            ' Same FieldName as the header retention field, but placed in the detail section with
            ' letter C.
            BookFields.FieldName = My.Resources.Resources.TABLE_SERIE_SERIE_RETENCION
            BookFields.FieldType = CLS_Template_Fields.eFieldType.INTEGER
            BookFields.isMandatory = True
            BookFields.Letter = "C"
            BookFields.Read_Only = False
            BookFields.SectionType = CLS_TemplateInfo.SECTION_DETAIL
            BookFields.TabIndex = 40
            BookFields.Width = 112
            FieldColl.Add(BookFields)

            'Se crea el campo de Notas de Credito
            BookFields = New CLS_Template_Fields
            BookFields.Coord_X = 5
            BookFields.Coord_Y = 165
            BookFields.Description = My.Resources.Text.TABLE_SERIE_NOTAS_CREDITO
            BookFields.Documentation = My.Resources.Text.TABLE_SERIE_NOTAS_CREDITO_DOC
            BookFields.FieldName = My.Resources.Text.TABLE_SERIE_NOTAS_CREDITO_SHORT
            BookFields.FieldType = CLS_Template_Fields.eFieldType.STRING
            BookFields.isMandatory = True
            BookFields.Length = 500
            BookFields.Letter = String.Empty
            BookFields.Read_Only = False
            BookFields.SectionType = CLS_TemplateInfo.SECTION_DETAIL
            BookFields.TabIndex = 45
            BookFields.Width = 400
            FieldColl.Add(BookFields)

            'Se crea el campo de Pagos
            BookFields = New CLS_Template_Fields
            BookFields.Coord_X = 5
            BookFields.Coord_Y = 185
            BookFields.Description = My.Resources.Text.TABLE_SERIE_PAGOS_CREDITO_SHORT
            BookFields.Documentation = My.Resources.Text.TABLE_SERIE_PAGOS_CREDITO_DOC
            BookFields.FieldName = My.Resources.Text.TABLE_SERIE_PAGOS_CREDITO
            BookFields.FieldType = CLS_Template_Fields.eFieldType.STRING
            BookFields.isMandatory = True
            BookFields.Length = 1000
            BookFields.Letter = String.Empty
            BookFields.Read_Only = False
            BookFields.SectionType = CLS_TemplateInfo.SECTION_DETAIL
            BookFields.TabIndex = 50
            BookFields.Width = 400
            FieldColl.Add(BookFields)

            ' The other columns CLS_SerieDAO.Insert writes, the series' and its folios' (lines), and the
            ' lines' series that its reads filter on (IDSERIE).
            For Each Campo In {("RFCEMISOR", CLS_TemplateInfo.SECTION_DATA), ("BOOKID", CLS_TemplateInfo.SECTION_DATA), ("ACTIVE", CLS_TemplateInfo.SECTION_DATA), ("TIMBRARFACTURA", CLS_TemplateInfo.SECTION_DATA),
                               ("OMITIR_FACTURA", CLS_TemplateInfo.SECTION_DATA), ("LASTFOLIO", CLS_TemplateInfo.SECTION_DETAIL), ("XmlUrlFolios", CLS_TemplateInfo.SECTION_DETAIL), ("IDSERIE", CLS_TemplateInfo.SECTION_DETAIL)}
                FieldColl.Add(New CLS_Template_Fields With {.FieldName = Campo.Item1, .Description = Campo.Item1, .FieldType = CLS_Template_Fields.eFieldType.STRING, .Length = 250, .SectionType = Campo.Item2, .Coord_X = 5, .Width = 112})
            Next

            'Se crea la Plantilla
            Template = New CLS_Template
            Template.Description = BookInfo.Name
            Template.Fields = FieldColl
            ' This version string is fixed here and separate from the TemplateVersion constant.
            Template.Version = "1.0.4027.4386"

            'Se llena el objeto que se usara para crear los objetos "BOOK" y "Template"
            GetSeriesBookStructure = New CLS_BookStructure(_AssemblyName, BookInfo, ModuleName, Template)

        Catch ex As Exception
            Dim Message As String = My.Resources.Text.ERROR_SERIE_APPROVAL_STRU & ex.Message
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try

    End Function

    ''' <summary>
    ''' Returns the id of the help entry whose Description is HELP_NAME_SERIES_RETENCIONES, creating
    ''' it on the first call, or 0 when the series book does not exist. A new entry shows the
    ''' approval year column of the series header table, under a code formatted with the book id,
    ''' and is bound to the filter from GetOrCreateFiltroSeriesRetenciones.
    ''' </summary>
    Public Function GetOrCreateSeriesRetencionesHelp() As Integer
        Dim TabBal As New CoreFoundation.eBook.BusinessLayer.CLS_Book
        Dim bookId As Integer = TabBal.GetId(My.Resources.Tables.MDL_SERIE_KEY)
        Dim tableName As String = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA().GetHeaderTableName(My.Resources.Tables.MDL_SERIE_KEY)
        GetOrCreateSeriesRetencionesHelp = 0
        If bookId > 0 Then
            Dim clsHELP As New CoreFoundation.eBook.DataLayer.CLS_HELP
            Dim FindTap = New CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo With {.Description = My.Resources.Text.HELP_NAME_SERIES_RETENCIONES}
            Dim lstTabs As List(Of CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo) = clsHELP.FindBy(FindTap)
            If lstTabs IsNot Nothing AndAlso lstTabs.Count > 0 Then
                GetOrCreateSeriesRetencionesHelp = lstTabs.Item(0).Id
            Else
                FindTap.Field1 = My.Resources.Resources.TABLE_SERIE_APROBATION_YEAR
                FindTap.Code = String.Format(My.Resources.Text.EBOOK_BOOK_TABLE_CODE, bookId)
                FindTap.Header1 = My.Resources.Text.DETAIL_ANIO
                FindTap.TableName = tableName
                FindTap.FilterId = GetOrCreateFiltroSeriesRetenciones()
                ' Insert is reached through the CLS_TAB_EST type of the same object; the id it
                ' returns is stored on FindTap and returned.
                FindTap.Id = DirectCast(clsHELP, CoreFoundation.eBook.DataLayer.CLS_TAB_EST).Insert(FindTap)

                GetOrCreateSeriesRetencionesHelp = FindTap.Id
            End If
        End If

        Return GetOrCreateSeriesRetencionesHelp
    End Function




    ''' <summary>
    ''' Finds the template filter by its description, or creates it once, bound to the series book's
    ''' template with a single '=' condition whose default value is -1. Throws when the series book
    ''' is missing, because bookInfo is used without a check.
    ''' </summary>
    Public Function GetOrCreateFiltroSeriesRetenciones() As Integer
        Try

            Dim clsBook As New CLS_Book
            Dim bookInfo As CLS_BookInfo = clsBook.GetBook(My.Resources.Tables.MDL_SERIE_KEY)
            Dim templateId As Integer = bookInfo.TemplateId
            Dim templateFilter As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters
            templateFilter.FilterDescription = My.Resources.Text.TEMPLATE_FILTER_RETENCIONES
            Dim templateFitlerlist As List(Of CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters) = CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters.FindBy(templateFilter)
            Dim filterId As Integer
            If templateFitlerlist IsNot Nothing AndAlso templateFitlerlist.Count > 0 Then
                filterId = templateFitlerlist(0).FilterId
            Else
                templateFilter.FilterDescription = My.Resources.Text.TEMPLATE_FILTER_RETENCIONES
                templateFilter.TemplateId = templateId
                templateFilter.FilterSelection = My.Resources.Text.TEMPLATE_FILTER_SELECTION
                Dim filterDetail As New CoreFoundation.eBook.BusinessLayer.CLS_TemplateFilters_Detail With {.VariableName = My.Resources.Text.TEMPLATE_FILTER_VARIABLE_NAME, .Concatena = My.Resources.Text.TEMPLATE_FILTER_CONCAT, .FieldName = My.Resources.Resources.TABLE_SERIE_DOC_DATE, .FieldDescription = My.Resources.Text.DETAIL_SERIE_RETENCION, .FieldBookType = CLS_Template_Fields.eFieldType.INTEGER, .SectionType = "D", .Operator = "=", .DefValue = "-1"}

                templateFilter.FilterCollection = New List(Of CoreFoundation.eBook.BusinessLayer.CLS_TemplateFilters_Detail)
                templateFilter.FilterCollection.Add(filterDetail)
                filterId = templateFilter.Save()

            End If

            Return filterId

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Same find-or-create pattern as GetOrCreateSeriesRetencionesHelp, using the
    ''' HELP_NAME_FOLIOS_SERIES description and the filter from GetOrCreateFiltroSeriesFacturacion.
    ''' </summary>
    Public Function GetHelpSerie() As Integer
        Dim tabBal As New CoreFoundation.eBook.BusinessLayer.CLS_Book
        Dim bookId As Integer = tabBal.GetId(My.Resources.Tables.MDL_SERIE_KEY)
        Dim tableName As String = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA().GetHeaderTableName(My.Resources.Tables.MDL_SERIE_KEY)
        GetHelpSerie = 0
        If bookId > 0 Then
            Dim HELP As New CoreFoundation.eBook.DataLayer.CLS_HELP
            Dim FindTap = New CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo With {.Description = My.Resources.Text.HELP_NAME_FOLIOS_SERIES}
            Dim lstTabs As List(Of CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo) = HELP.FindBy(FindTap)
            If lstTabs IsNot Nothing AndAlso lstTabs.Count > 0 Then
                GetHelpSerie = lstTabs.Item(0).Id
            Else
                FindTap.Field1 = My.Resources.Resources.TABLE_SERIE_APROBATION_YEAR
                FindTap.Code = String.Format(My.Resources.Text.EBOOK_BOOK_TABLE_CODE, bookId)
                FindTap.Header1 = My.Resources.Text.DETAIL_ANIO
                FindTap.TableName = tableName
                FindTap.FilterId = GetOrCreateFiltroSeriesFacturacion()
                FindTap.Id = DirectCast(HELP, CoreFoundation.eBook.DataLayer.CLS_TAB_EST).Insert(FindTap)
                GetHelpSerie = FindTap.Id
            End If
        End If


        Return GetHelpSerie
    End Function

    ''' <summary>
    ''' Same as GetOrCreateFiltroSeriesRetenciones, but keyed by TEMPLATE_FILTER_SERIES_CFDI, with
    ''' its single condition on the approval number field.
    ''' </summary>
    Public Function GetOrCreateFiltroSeriesFacturacion() As Integer
        Try

            Dim clsBook As New CLS_Book
            Dim bookInfo As CLS_BookInfo = clsBook.GetBook(My.Resources.Tables.MDL_SERIE_KEY)
            Dim templateId As Integer = bookInfo.TemplateId

            Dim templateFilter As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters
            templateFilter.FilterDescription = My.Resources.Text.TEMPLATE_FILTER_SERIES_CFDI
            Dim templateFitlerlist As List(Of CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters) = CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters.FindBy(templateFilter)
            Dim filterId As Integer
            If templateFitlerlist IsNot Nothing AndAlso templateFitlerlist.Count > 0 Then
                filterId = templateFitlerlist(0).FilterId
            Else
                templateFilter.FilterDescription = My.Resources.Text.TEMPLATE_FILTER_SERIES_CFDI
                templateFilter.TemplateId = templateId
                templateFilter.FilterSelection = My.Resources.Text.TEMPLATE_FILTER_SELECTION
                Dim filterDetail As New CoreFoundation.eBook.BusinessLayer.CLS_TemplateFilters_Detail With {.VariableName = My.Resources.Text.TEMPLATE_FILTER_VARIABLE_NAME, .Concatena = My.Resources.Text.TEMPLATE_FILTER_CONCAT, .FieldName = My.Resources.Resources.TABLE_SERIE_APROBATION_NUMBER, .FieldDescription = My.Resources.Text.DETAIL_FIRST_FOLIO, .FieldBookType = CLS_Template_Fields.eFieldType.INTEGER, .SectionType = "D", .Operator = "=", .DefValue = "-1"}

                templateFilter.FilterCollection = New List(Of CoreFoundation.eBook.BusinessLayer.CLS_TemplateFilters_Detail)
                templateFilter.FilterCollection.Add(filterDetail)
                filterId = templateFilter.Save()

            End If

            Return filterId

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Agrega el campo y valor para reflejar en el encabezado de facturas las notas de credito a que apliquen.
    ''' </summary>
    ''' <returns>SubQuery para el Reporte de Factura.</returns>
    Public Function GetSeriesNotasCreditoQueryPart() As String
        Return dq.GetSeriesNotasCreditoQueryPart()
    End Function

    Public Function GetSeriesPAG() As DataTable
        Return dq.GetSeriesPAG()
    End Function

End Class
End Namespace
