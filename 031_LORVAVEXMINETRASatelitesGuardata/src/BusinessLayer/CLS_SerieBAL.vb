' Business layer for invoice series and their folio ranges; most data calls go straight to the one
' CLS_SerieDAO held in m_SerieDAO, whose connection string the ConnectionString property exposes.
' Two methods write an XML folio file to disk: SendFoliosRequest writes a request, mails it and
' deletes it, and the Shared CreateResponseSerieFile writes a response carrying an encoded serial
' key. FoliosAreValidForSAT checks a folio against the SAT folio rows the DAO returns for an RFC.
' NotifyCantidadFolios mails a low-folio warning at most once per calendar day, using a stored
' project variable as the day marker. GetSeriesBookStructure defines the eFact_Folios book
' template, and the help and filter methods find or create lookup entries over that book, each
' help creation first getting its filter id.
Imports DevExpress.XtraEditors
Imports System.Text
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.EVRERA.[GLOBAL]
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.DataAccess

Namespace BusinessLayer
Public Class CLS_SerieBAL

    ''' <summary>
    ''' Data-access object behind the pass-through methods and FoliosAreValidForSAT; each BAL
    ''' instance has its own, and the methods that build files, send mail or define the book do not
    ''' use it.
    ''' </summary>
    Private m_SerieDAO As New CLS_SerieDAO

    ''' <summary>
    ''' Sole recipient of the request mail built in SendFoliosRequest.
    ''' </summary>
    Const LorvavexRequestFoliosMail As String = "request@billing.example"
    ''' <summary>
    ''' Copied into the template's Version in GetSeriesBookStructure, so changing it changes the
    ''' version every built book structure reports.
    ''' </summary>
    Public Const TemplateVersion As String = "4.4.0.3"

    ''' <summary>
    ''' Nothing is stored in this class; get and set go straight to m_SerieDAO, so the DAO holds the
    ''' only copy of the setting.
    ''' </summary>
    Public Property ConnectionString() As String
        Get
            Return m_SerieDAO.ConnectionString
        End Get
        Set(ByVal value As String)
            m_SerieDAO.ConnectionString = value
        End Set
    End Property

    ''' <summary>
    ''' Pass-through; the result for an unknown series name is whatever the DAO's GetSerieBySerie
    ''' returns.
    ''' </summary>
    Public Function GetSeriesBySerie(ByVal SerieName As String) As CLS_SerieInfo
        Return m_SerieDAO.GetSerieBySerie(SerieName)
    End Function
    ''' <summary>
    ''' Both maintenance calls run entirely in the DAO; nothing is checked or prepared here first.
    ''' </summary>
    Public Sub UpdateGeneraISHFieldFromTable()
        m_SerieDAO.UpdateGeneraISHFieldFromTable()
    End Sub
    Public Sub DeleteUnnecessaryFieldsFromTemplate()
        m_SerieDAO.DeleteUnnecessaryFieldsFromTemplate()
    End Sub
    ''' <summary>
    ''' The plain series table and the details table below come from separate DAO queries.
    ''' </summary>
    Public Function GetSeriesTable() As System.Data.DataTable
        Return m_SerieDAO.GetSeriesTable
    End Function

    Public Function GetSeriesDetailsTable() As System.Data.DataTable
        Return m_SerieDAO.GetSeriesDetailsTable
    End Function

    ''' <summary>
    ''' Despite its name, this returns the DAO's GetFoliosListadoSAT result.
    ''' </summary>
    Public Function GetSeriesListadoTable() As DataTable
        Return m_SerieDAO.GetFoliosListadoSAT
    End Function

    ''' <summary>
    ''' Calls the DAO overload that takes no transaction argument.
    ''' </summary>
    Public Function SetNextFolioTo(ByVal SerieInfo As CLS_SerieInfo, ByVal NextFolio As Long) As Integer
        m_SerieDAO.SetNextFolioTo(SerieInfo, NextFolio)
    End Function
    ''' <summary>
    ''' Same DAO method, handed the caller's CLS_SqlCommandWithTransaction so the folio update runs
    ''' on the caller's command.
    ''' </summary>
    Public Function SetNextFolioToWithTransact(ByVal SerieInfo As CLS_SerieInfo, ByVal NextFolio As Integer, ByVal CLS_SQLCommandWithTransaction As CLS_SqlCommandWithTransaction) As Integer
        m_SerieDAO.SetNextFolioTo(SerieInfo, NextFolio, CLS_SQLCommandWithTransaction)
    End Function
    ''' <summary>
    ''' Builds a request file for the series, e-mails it as an attachment to
    ''' LorvavexRequestFoliosMail, then deletes it. Returns 1 after a send. When SerieInfo is
    ''' Nothing it falls through and returns the Integer default 0.
    ''' </summary>
    Public Function SendFoliosRequest(ByVal SerieInfo As CLS_SerieInfo) As Integer
        Try
            If SerieInfo IsNot Nothing Then
                Dim SendResult As Integer
                ' Hyphens are stripped from the RFC and file name only, not from TempDirectory.
                ' TempDirectory is concatenated without a separator, so it must already
                ' end with one.
                Dim FileName As String = gSystemConfig.TempDirectory & Replace(SerieInfo.Rfc & "Request.lf", "-", "")

                Dim MailCollection() As String = {LorvavexRequestFoliosMail}
                ' The request file is the only attachment; for an Rfc of "AB-12" its name is
                ' "AB12Request.lf", appended to TempDirectory.
                Dim AttachCollection() As String = {FileName}

                ' SMTP server, port, login, password and SSL flag for the send come from this
                ' client configuration.
                Dim confData As CLS_ClientConfiguration = New CLS_ClientConfiguration()
                Dim Coneti As CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo = confData.GetConfig

                ' Runs before the StreamWriter below opens FileName, which would fail if the
                ' directory did not exist.
                If Not IO.Directory.Exists(gSystemConfig.TempDirectory) Then
                    IO.Directory.CreateDirectory(gSystemConfig.TempDirectory)
                End If

                ' Only RazonSocial from the company record is used, in the mail body.
                Dim compData As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL
                Dim Compania As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = compData.GetCompaniaInfo

                ' Same layout as the file from CreateResponseSerieFile except that there are no
                ' IdLicencia or IdProyecto elements; the RFC is trimmed before being passed
                ' through CLS_Xml.XMLScape.
                Dim FoliosXmlBuilder As New StringBuilder
                FoliosXmlBuilder.Append("<?xml version = ""1.0"" encoding = ""UTF-8""?>")
                FoliosXmlBuilder.AppendLine()
                FoliosXmlBuilder.Append("<Folios xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2001/XMLSchema"">")
                FoliosXmlBuilder.AppendLine()
                FoliosXmlBuilder.AppendFormat("  <RFC>{0}</RFC>", CLS_Xml.XMLScape(SerieInfo.Rfc.ToString.Trim))
                FoliosXmlBuilder.AppendLine()
                FoliosXmlBuilder.AppendFormat("  <Serie>{0}</Serie>", SerieInfo.Serie)
                FoliosXmlBuilder.AppendLine()
                FoliosXmlBuilder.AppendFormat("  <ApprovalNumber>{0}</ApprovalNumber>", SerieInfo.ApprovalNumber.ToString)
                FoliosXmlBuilder.AppendLine()
                FoliosXmlBuilder.AppendFormat("  <ApprovalYear>{0}</ApprovalYear>", SerieInfo.ApprovalYear.ToString)
                FoliosXmlBuilder.AppendLine()
                FoliosXmlBuilder.AppendFormat("  <FirstFolio>{0}</FirstFolio>", SerieInfo.FirstFolio.ToString)
                FoliosXmlBuilder.AppendLine()
                FoliosXmlBuilder.AppendFormat("  <NextFolio>{0}</NextFolio>", SerieInfo.FirstFolio)
                FoliosXmlBuilder.AppendLine()
                FoliosXmlBuilder.AppendFormat("  <LastFolio>{0}</LastFolio>", SerieInfo.LastFolio)
                FoliosXmlBuilder.AppendLine()
                FoliosXmlBuilder.AppendFormat("  <SerialKey>{0}</SerialKey>", SerieInfo.SerialKey)
                FoliosXmlBuilder.AppendLine()
                FoliosXmlBuilder.Append("</Folios>")
                ' The StreamWriter(path) constructor writes UTF-8 without a byte order mark, which
                ' matches the encoding the declaration names; WriteLine adds a trailing line break
                ' after the closing tag.
                Dim writer As New IO.StreamWriter(FileName)
                writer.WriteLine(FoliosXmlBuilder)
                writer.Close()
                Try
                    ' Envio de mail
                    Dim SubjectBuilder As New StringBuilder
                    ' Despite the variable name, this text is passed as the message body; each
                    ' line puts a vbCrLf before its <BR> and AppendLine adds another newline.
                    SubjectBuilder.AppendLine(String.Format("Solicitud de Folios para facturación electrónica @Facturak:{0} <BR>", vbCrLf))
                    SubjectBuilder.AppendLine(String.Format("Razón Social: {0} {1} <BR>", Compania.RazonSocial, vbCrLf))
                    SubjectBuilder.AppendLine(String.Format("RFC: {0} {1} <BR>", SerieInfo.Rfc, vbCrLf))
                    SubjectBuilder.AppendLine(String.Format("Nombre de la Serie: {0} {1} <BR>", SerieInfo.Serie, vbCrLf))
                    SubjectBuilder.AppendLine(String.Format("Año de Aprobación: {0} {1} <BR>", SerieInfo.ApprovalYear, vbCrLf))
                    SubjectBuilder.AppendLine(String.Format("Número de Aprobación: {0} {1} <BR>", SerieInfo.ApprovalNumber, vbCrLf))
                    SubjectBuilder.AppendLine(String.Format("Folio Inicial: {0} {1} <BR>", SerieInfo.FirstFolio, vbCrLf))
                    SubjectBuilder.AppendLine(String.Format("Folio Final: {0} {1} <BR>", SerieInfo.LastFolio, vbCrLf))

                    ' An exception from the send is rethrown below with a Spanish message that
                    ' keeps the original text in brackets; because that leaves before the delete,
                    ' the request file stays in TempDirectory.
                    SendResult = CLS_Email.SendEmailMessage(Coneti.SmtpServer, Coneti.SmtpPort, Coneti.SmtpLogin, Coneti.SmtpPass, "noreply@billing.example", "Facturak", MailCollection, "Solicitud de Folios", SubjectBuilder.ToString, False, True, AttachCollection, Coneti.SmtpSSL)
                Catch ex As Exception
                    Throw New Exception("Problemas al intentar envio de su solicitud. Intente de nuevo por favor [" & ex.Message & "]")
                End Try
                Try
                    ' Deletion errors are swallowed, so a request that was sent still returns 1.
                    IO.File.Delete(FileName)
                Catch ex As Exception
                End Try
                SendFoliosRequest = 1
                Exit Function
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Writes a response file whose serial key encodes the series data and the licence and project
    ''' ids, returning 1 once it is written and the Integer default 0 when SerieInfo is Nothing; as
    ''' a Shared method it uses no DAO or connection.
    ''' </summary>
    Shared Function CreateResponseSerieFile(ByVal FileName As String, ByVal SerieInfo As CLS_SerieInfo, Optional ByVal idLicencia As Integer = 0, Optional ByVal idProyecto As Integer = 0, Optional ByVal FinalPath As String = "") As Integer
        Dim partsDelimiter As Char = "-"c

        Try
            If SerieInfo IsNot Nothing Then

                ' For FileName "R-1.xml" with FinalPath "C:\out" this gives "C:\out\R1.xml"
                ' through Path.Combine; without FinalPath the name is appended directly to
                ' TempDirectory, so that setting must already end in a separator.
                If String.IsNullOrEmpty(FinalPath) = False Then

                    ' With FinalPath, hyphens are removed from the file name only, and the
                    ' directory created below is FinalPath exactly as given.
                    FileName = IO.Path.Combine(FinalPath, FileName.Replace("-", ""))

                    ' Created before the writer below opens the file, so a new FinalPath need not
                    ' exist beforehand.
                    If Not IO.Directory.Exists(FinalPath) Then
                        IO.Directory.CreateDirectory(FinalPath)
                    End If
                Else
                    FileName = String.Format("{0}{1}", gSystemConfig.TempDirectory, Replace(FileName, "-", ""))
                    If Not IO.Directory.Exists(gSystemConfig.TempDirectory) Then
                        IO.Directory.CreateDirectory(gSystemConfig.TempDirectory)
                    End If
                End If

                Dim FoliosXmlBuilder As StringBuilder
                ' Fields are joined with '-' in this fixed order; Rfc "X", Serie "A", approval
                ' number 7, year 9, folios 1 to 500 and the default ids give "X-A-7-9-1-500-0-0".
                Dim encfrase As String = SerieInfo.Rfc & partsDelimiter &
                    SerieInfo.Serie & partsDelimiter &
                    SerieInfo.ApprovalNumber.ToString & partsDelimiter &
                    SerieInfo.ApprovalYear.ToString & partsDelimiter &
                    SerieInfo.FirstFolio.ToString & partsDelimiter &
                    SerieInfo.LastFolio.ToString & partsDelimiter &
                    idLicencia.ToString() & partsDelimiter &
                    idProyecto.ToString()
                ' The encoded phrase is stored in SerieInfo.SerialKey before the XML is built,
                ' because the SerialKey element reads it from there.
                Dim encstr As String = PROCNASA.Funciones.Codifica_(encfrase)
                SerieInfo.SerialKey = encstr
                encstr = PROCNASA.Funciones.Decodifica_(encstr)

                ' Unlike the request file, Serie is trimmed, the RFC is escaped without trimming,
                ' and IdLicencia and IdProyecto follow SerialKey.
                FoliosXmlBuilder = New StringBuilder
                FoliosXmlBuilder.Append("<?xml version = ""1.0"" encoding = ""UTF-8""?>")
                FoliosXmlBuilder.AppendLine()
                FoliosXmlBuilder.Append("<Folios xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2001/XMLSchema"">")
                FoliosXmlBuilder.AppendLine()
                FoliosXmlBuilder.AppendFormat("  <RFC>{0}</RFC>", CLS_Xml.XMLScape(SerieInfo.Rfc))
                FoliosXmlBuilder.AppendLine()
                FoliosXmlBuilder.AppendFormat("  <Serie>{0}</Serie>", SerieInfo.Serie.Trim)
                FoliosXmlBuilder.AppendLine()
                FoliosXmlBuilder.AppendFormat("  <ApprovalNumber>{0}</ApprovalNumber>", SerieInfo.ApprovalNumber.ToString)
                FoliosXmlBuilder.AppendLine()
                FoliosXmlBuilder.AppendFormat("  <ApprovalYear>{0}</ApprovalYear>", SerieInfo.ApprovalYear.ToString)
                FoliosXmlBuilder.AppendLine()
                FoliosXmlBuilder.AppendFormat("  <FirstFolio>{0}</FirstFolio>", SerieInfo.FirstFolio.ToString)
                FoliosXmlBuilder.AppendLine()
                FoliosXmlBuilder.AppendFormat("  <NextFolio>{0}</NextFolio>", SerieInfo.FirstFolio)
                FoliosXmlBuilder.AppendLine()
                FoliosXmlBuilder.AppendFormat("  <LastFolio>{0}</LastFolio>", SerieInfo.LastFolio)
                FoliosXmlBuilder.AppendLine()
                FoliosXmlBuilder.AppendFormat("  <SerialKey>{0}</SerialKey>", SerieInfo.SerialKey)
                FoliosXmlBuilder.AppendLine()
                FoliosXmlBuilder.AppendFormat("  <IdLicencia>{0}</IdLicencia>", idLicencia)
                FoliosXmlBuilder.AppendLine()
                FoliosXmlBuilder.AppendFormat("  <IdProyecto>{0}</IdProyecto>", idProyecto)
                FoliosXmlBuilder.AppendLine()
                FoliosXmlBuilder.Append("</Folios>")
                Dim writer As New IO.StreamWriter(FileName)
                writer.WriteLine(FoliosXmlBuilder)
                writer.Close()

                ' Reached only after the writer closes; a write failure goes to the Catch and is
                ' rethrown instead.
                Return 1
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Returns an empty string when the folio lies inside the range of a matching SAT row, and
    ''' otherwise a Spanish message describing which part did not match; an empty result is the only
    ''' success value.
    ''' </summary>
    Public Function FoliosAreValidForSAT(ByVal emisorRFC As String,
                                        ByVal numAprobac As String, ByVal anioAprobac As String, ByVal serie As String, ByVal folio As Integer) As String
        Dim fNames As String = ""
        ' The DAO returns rows for this RFC only; Nothing or an empty table gives the "no folios
        ' registered" message.
        Dim SeriesSat As DataTable = m_SerieDAO.GetFoliosSATbyRFC(emisorRFC)
        If SeriesSat IsNot Nothing AndAlso SeriesSat.Rows.Count > 0 Then
            Dim arr() As DataRow
            Dim filtro As String
            ' The four trimmed arguments are compared as quoted strings in DataTable expression
            ' syntax; if no row matches, the result is the "approval number not found" message.
            filtro = String.Format("RFC='{0}' and NoAprobacion='{1}' and AnoAprobacion='{2}' and Serie='{3}'", New String() {emisorRFC.Trim, numAprobac.Trim, anioAprobac.Trim, serie.Trim})
            arr = SeriesSat.Select(filtro)
            If arr IsNot Nothing AndAlso arr.Length > 0 Then
                ' Only the first row's year is compared, against the trimmed anioAprobac.
                If arr(0).Item("AnoAprobacion").ToString.Trim = anioAprobac.Trim Then
                    ' Returns "" at the first row whose range contains folio; otherwise the loop
                    ' runs to the end and the message set for the last row is returned. Val parses
                    ' the stored bounds, so with FolioInicial "1" and FolioFinal "100", folio 100
                    ' passes and folio 101 gets the out-of-range message.
                    For i As Integer = 0 To arr.Length - 1
                        If arr(i)("Serie").ToString.Trim = serie.Trim Then
                            If Val(arr(i)("FolioInicial").ToString) <= folio And Val(arr(i)("FolioFinal").ToString) >= folio Then
                                Return ""
                            Else
                                fNames = "El Folio está fuera del Rango Folios de este RFC que tiene en el SAT."
                            End If
                        Else
                            fNames = "La Serie no concuerda con el Número de Aprobación de los Folios de este RFC que tiene en el SAT."
                        End If
                    Next
                Else
                    fNames = "El Año de Aprobación no concuerda con el Número de Aprobación de los Folios de este RFC que tiene en el SAT."
                End If
            Else
                fNames = "No se encontró ese Número de Aprobación en los Folios de este RFC que tiene en el SAT."
            End If
        Else
            fNames = "Este RFC no tiene dado de alta ningunos Folios en el SAT."
        End If
        Return fNames
    End Function
    ''' <summary>
    ''' Pass-through; lets callers check for the SAT folio table before calling
    ''' FoliosAreValidForSAT.
    ''' </summary>
    Public Function SatFoliosTableExists() As Boolean
        Return m_SerieDAO.SatFoliosTableExists
    End Function
    ''' <summary>
    ''' Mails a low-folio warning to the administrator and a support mailbox once more than 80
    ''' percent of the range is used, at most once per day. Returns True only after the mail is sent
    ''' and the date saved; below the threshold, on a day already notified, or when anything in the
    ''' send path throws, it returns the Boolean default False.
    ''' </summary>
    Public Function NotifyCantidadFolios(ByVal NextFolio As Long, ByVal SerieInfo As CLS_SerieInfo, ByVal GeneralCfg As CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo) As Boolean
        ' Division is floating point and the result is rounded to Long. For example, with folios
        ' 1 to 1000, NextFolio 850 gives 85 and warns, while 800 gives 80 and does not.
        Dim porcentaje As Long = ((NextFolio - SerieInfo.FirstFolio) / (SerieInfo.LastFolio - SerieInfo.FirstFolio + 1)) * 100

        If porcentaje > 80 Then
            Dim fecha As Date

            Dim ProjVarien As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_ProjectVariableBAL
            Dim ProjVarInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ProjectVariableInfo
            ' The project variable Facturak/Folios/CantidadFolios records when the last warning
            ' went out; only its date part is kept for the comparison below.
            ProjVarInfo = ProjVarien.GetProjectVariable("Facturak", "Folios", "CantidadFolios")
            If ProjVarInfo IsNot Nothing Then
                fecha = New Date(ProjVarInfo.FechaValue.Year, ProjVarInfo.FechaValue.Month, ProjVarInfo.FechaValue.Day)
            End If

            ' A missing variable or a stored date other than today triggers the mail; after a
            ' successful save, later calls on the same day send nothing.
            If ProjVarInfo Is Nothing OrElse fecha <> New Date(Now.Year, Now.Month, Now.Day) Then
                Try
                    Dim compData As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL
                    Dim Compania As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = compData.GetCompaniaInfo

                    ' Envio de mail
                    Dim MailCollection(1) As String
                    MailCollection(0) = GeneralCfg.AdministratorEmail
                    MailCollection(1) = "support@vendor.example"

                    ' The SMTP login is also used as the sender address; the body reports
                    ' LastFolio minus NextFolio, so 1000 and 850 report 150 folios left.
                    CLS_Email.SendEmailMessage(GeneralCfg.SmtpServer, GeneralCfg.SmtpPort, GeneralCfg.SmtpLogin, GeneralCfg.SmtpPass,
                                               GeneralCfg.SmtpLogin, "FACTURAK", MailCollection, String.Format("Folios {0}", Compania.NombreComercial), String.Format("IMPORTANTE: Unicamente le restan {0} folios. Considere la solicitud de mas folios ya que de lo contrario se puede quedar sin folios.", SerieInfo.LastFolio - NextFolio), True, True, Nothing, GeneralCfg.SmtpSSL)

                    ' The first warning creates the variable with value type FECHA; after that the
                    ' same record is updated.
                    If ProjVarInfo Is Nothing Then
                        ProjVarInfo = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ProjectVariableInfo With {.ProgramName = "Facturak", .SectionName = "Folios", .VariableName = "CantidadFolios", .ValueType = "FECHA"}
                    End If
                    ' Set only after the send returns, so a failed send leaves the stored date
                    ' unchanged and the next call tries again.
                    ProjVarInfo.FechaValue = Now
                    ProjVarien.Save(ProjVarInfo)

                    Return True
                Catch ex As Exception
                End Try

            End If
        End If
    End Function
    ''' <summary>
    ''' Describes the eFact_Folios book: a book record, a template of header fields (SectionType
    ''' "E") and detail fields ("D") at version TemplateVersion, and a description message. All of
    ''' it is wrapped in a CLS_BookStructure for the given assembly name.
    ''' </summary>
    Public Function GetSeriesBookStructure(ByVal _AssemblyName As String) As CLS_BookStructure
        Try

            Dim message As String = "Book para almacenar los datos de las series y los folios."

            Dim _BookInfo As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo
            ' A new book starts at folio 1 with status 0; LastUser is the current global user's
            ' login, and ModuleName comes from the resource, not from _AssemblyName.
            With _BookInfo
                .ActualFolio = 1
                .InitialFolio = 1
                .LastUser = PROCNASA.[GLOBAL].gUsuario.Login
                .Name = "eFact_Folios"
                .Description = "Series/Folios"
                .Status = 0
                .IsForModule = True
                .ModuleName = My.Resources.AssemblyName
            End With

            ' Fields are added in tab order; the filter and help methods below refer to the
            ' FieldName values Series, OperationType and IsRetencion defined here.
            Dim FieldColecction As New CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
            Dim field As CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

            field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With field
                .Coord_X = 5
                .Coord_Y = 5
                .Description = "RFC"
                .Documentation = "RFC usado para esta serie"
                .FieldName = "RFC"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 20
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 0
                .Width = 112
            End With
            FieldColecction.Add(field)

            ' OperationType is the header field that GetOrCreateFiltroSeriesFacturacion filters
            ' on, with value 1.
            field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With field
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "Tipo Operacion:"
                .Documentation = "Tipo de operacion de la serie"
                .FieldName = "OperationType"
                .FieldType = "NUMERO"
                .isMandatory = True
                .Length = 20
                .Letter = "A"
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 5
                .Width = 112
            End With
            FieldColecction.Add(field)

            ' Series is the column the help entries show as Field1 under the header "Serie".
            field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With field
                .Coord_X = 5
                .Coord_Y = 45
                .Description = "Serie"
                .Documentation = "Serie"
                .FieldName = "Series"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 10
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 10
                .Width = 112
            End With
            FieldColecction.Add(field)

            field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With field
                .Coord_X = 5
                .Coord_Y = 65
                .Description = "Sig. Folio"
                .Documentation = "Siguente Folio a utilizar"
                .FieldName = "NextFolio"
                .FieldType = "NUMERO"
                .isMandatory = True
                .Letter = "B"
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 15
                .Width = 112
            End With
            FieldColecction.Add(field)

            field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With field
                .Coord_X = 5
                .Coord_Y = 85
                .Description = "Activo"
                .Documentation = "Indica si la serie esta activa"
                .FieldName = "Active"
                .FieldType = "NUMERO"
                .isMandatory = True
                .Letter = "C"
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 20
                .Width = 112
            End With
            FieldColecction.Add(field)

            field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With field
                .Coord_X = 5
                .Coord_Y = 105
                .Description = "BookId"
                .Documentation = "Indica el numero de book asignado a la serie"
                .FieldName = "BookId"
                .FieldType = "NUMERO"
                .isMandatory = True
                .Letter = "D"
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 25
                .Width = 112
            End With
            FieldColecction.Add(field)

            ' IsRetencion is the yes/no field that GetOrCreateFiltroSeriesRetenciones selects on,
            ' counting a null as 0.
            field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With field
                .Coord_X = 5
                .Coord_Y = 125
                .Description = "Es para Retenciones"
                .Documentation = "Indica si la serie será para retenciones"
                .FieldName = "IsRetencion"
                .FieldType = "SINO"
                .isMandatory = True
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 29
                .Width = 112
            End With
            FieldColecction.Add(field)

            field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With field
                .Coord_X = 5
                .Coord_Y = 145
                .Description = "Timbra Factura?"
                .Documentation = "Indica si la factura será sellada"
                .FieldName = "TimbraFactura"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 10
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 30
                .Width = 112
            End With
            FieldColecction.Add(field)

            ' OmitirFactura is the only field given a DefaultValue, which is 0.
            field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With field
                .Coord_X = 5
                .Coord_Y = 165
                .Description = "Omitir Factura?"
                .Documentation = "Indica si la factura podra ser Omitida al generar factura"
                .FieldName = "OmitirFactura"
                .FieldType = "SINO"
                .isMandatory = True
                .Length = 10
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 31
                .DefaultValue = 0
            End With
            FieldColecction.Add(field)

            field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With field
                .Coord_X = 20
                .Coord_Y = 85
                .Description = "Numero Aprovacion"
                .Documentation = "Numero de aprovacion SAT"
                .FieldName = "ApprovalNumber"
                .FieldType = "NUMERO"
                .isMandatory = True
                .Letter = "E"
                .Read_Only = False
                .SectionType = "D"c
                .TabIndex = 31
                .Width = 112
            End With
            FieldColecction.Add(field)

            field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With field
                .Coord_X = 5
                .Coord_Y = 85
                .Description = "Año Aprobacion"
                .Documentation = "Año de aporbacion de la serie"
                .FieldName = "ApprovalYear"
                .FieldType = "NUMERO"
                .isMandatory = True
                .Letter = "F"
                .Read_Only = False
                .SectionType = "D"c
                .TabIndex = 32
                .Width = 112
            End With
            FieldColecction.Add(field)

            field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With field
                .Coord_X = 5
                .Coord_Y = 105
                .Description = "Folio Inicial"
                .Documentation = "Indica el primer folio de la serie"
                .FieldName = "FirstFolio"
                .FieldType = "NUMERO"
                .isMandatory = True
                .Letter = "G"
                .Read_Only = False
                .SectionType = "D"c
                .TabIndex = 35
                .Width = 112
            End With
            FieldColecction.Add(field)

            field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With field
                .Coord_X = 5
                .Coord_Y = 145
                .Description = "Folio Final"
                .Documentation = "Indica el ultimo folio de la serie"
                .FieldName = "LastFolio"
                .FieldType = "NUMERO"
                .isMandatory = True
                .Letter = "H"
                .Read_Only = False
                .SectionType = "D"c
                .TabIndex = 40
                .Width = 112
            End With
            FieldColecction.Add(field)

            ' SerialKey is the field with room for the encoded key, up to 500 characters, placed
            ' with XmlFolios in the detail section.
            field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With field
                .Coord_X = 5
                .Coord_Y = 165
                .Description = "Serial Key"
                .Documentation = "Llave de activacion de la serie"
                .FieldName = "SerialKey"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 500
                .Letter = ""
                .Read_Only = False
                .SectionType = "D"c
                .TabIndex = 45
                .Width = 400
            End With
            FieldColecction.Add(field)

            field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With field
                .Coord_X = 5
                .Coord_Y = 185
                .Description = "Archivo Folios"
                .Documentation = "Archivo de Activacion de Folios"
                .FieldName = "XmlFolios"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 1000
                .Letter = ""
                .Read_Only = False
                .SectionType = "D"c
                .TabIndex = 50
                .Width = 400
            End With
            FieldColecction.Add(field)

            ' The template takes the book's name as its description, so the book and template are
            ' both identified as eFact_Folios.
            Dim tmp As New CoreFoundation.eBook.BusinessLayer.CLS_Template
            With tmp
                .Description = _BookInfo.Name
                .Fields = FieldColecction
                .Version = TemplateVersion
            End With

            Dim bookStr As New CLS_BookStructure(_AssemblyName, _BookInfo, message, tmp)
            Return bookStr
        Catch ex As Exception
            ' Any failure is written to the console and thrown again as a new exception whose
            ' message is prefixed with the method name.
            Dim message = "eFact.GetSeriesBookStructure: " & ex.Message
            Console.WriteLine(message)
            Throw New Exception(message)
        End Try
    End Function

    ''' <summary>
    ''' Returns the id of the help entry described AYUDA-SeriesRetenciones, creating it if FindBy
    ''' finds none; returns 0 when the eFact_Folios book has no positive id.
    ''' </summary>
    Public Function GetOrCreateSeriesRetencionesHelp() As Integer
        Dim Bookdata As New CLS_Book()
        Dim BookId As Integer = Bookdata.GetId("eFact_Folios")
        Dim MasterBookData As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA()
        Dim TableName = MasterBookData.GetHeaderTableName("eFact_Folios")

        Dim retVal As Integer = 0
        If BookId > 0 Then
            Dim ta As New CoreFoundation.eBook.DataLayer.CLS_HELP
            Dim taf As New CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo
            taf.Description = "AYUDA-SeriesRetenciones"
            Dim tret As Generic.List(Of CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo) = ta.FindBy(taf)
            If tret IsNot Nothing AndAlso tret.Count > 0 Then
                retVal = tret(0).Id
            Else
                taf.Field1 = "Series"
                ' Code joins a fixed prefix with the book id, so BookId 12 gives "AF4-12"; the
                ' entry created by GetHelpSerie uses the same code.
                taf.Code = String.Format("AF4-{0}", BookId)
                taf.Header1 = "Serie"
                taf.TableName = TableName
                ' The filter is fetched or created first, so the new entry is inserted with its
                ' FilterId already set.
                taf.FilterId = GetOrCreateFiltroSeriesRetenciones()
                ' The id from Insert is both stored on the entry and returned.
                taf.Id = ta.Insert(taf)
                retVal = taf.Id
            End If
        End If

        Return retVal
    End Function
    ''' <summary>
    ''' Returns the FilterId of the template filter described "Solo Series Retenciones", creating
    ''' and saving it against the eFact_Folios template when none exists.
    ''' </summary>
    Public Function GetOrCreateFiltroSeriesRetenciones() As Integer
        Try
            Dim Bookdata As New CLS_Book()
            ' If GetBook returns Nothing, reading TemplateId throws, and the exception is passed
            ' on to the caller.
            Dim info = Bookdata.GetBook("eFact_Folios")
            Dim plantillaId As Integer = info.TemplateId

            Dim tfil As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters
            tfil.FilterDescription = "Solo Series Retenciones"
            ' FindBy gets only the description set above; the first match it returns is reused.
            Dim tfret As Generic.List(Of CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters) = CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters.FindBy(tfil)
            If tfret IsNot Nothing AndAlso tfret.Count > 0 Then
                Return tfret(0).FilterId
            Else
                tfil.FilterDescription = "Solo Series Retenciones"
                tfil.TemplateId = plantillaId
                ' isnull counts a missing IsRetencion as 0, so only series flagged 1 pass; the
                ' selection also requires num_doc > 0.
                tfil.FilterSelection = "isnull(IsRetencion,0)=1 and num_doc > 0"
                Dim tfildt As New CoreFoundation.eBook.BusinessLayer.CLS_TemplateFilters_Detail
                ' The single detail row binds variable @ftro1 to IsRetencion = 1 in the header
                ' section "E", the section where GetSeriesBookStructure puts that field.
                tfildt.VariableName = "@ftro1"
                tfildt.Concatena = "Y"
                tfildt.FieldName = "IsRetencion"
                tfildt.FieldDescription = "Sólo Series de Retenciones"
                tfildt.FieldBookType = "NUMERO"
                tfildt.SectionType = "E"
                tfildt.Operator = "="
                tfildt.DefValue = "1"
                tfil.FilterCollection = New Generic.List(Of CoreFoundation.eBook.BusinessLayer.CLS_TemplateFilters_Detail)
                tfil.FilterCollection.Add(tfildt)
                ' Save's return value is handed back as the new filter's id.
                Return tfil.Save()
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Same find-or-create flow as GetOrCreateSeriesRetencionesHelp, but for the entry described
    ''' AYUDA-SeriesFacturacion and using the invoice-series filter.
    ''' </summary>
    Public Function GetHelpSerie() As Integer
        Dim Bookdata As New CLS_Book()
        Dim BookId As Integer = Bookdata.GetId("eFact_Folios")
        Dim MasterBookData As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA()
        Dim TableName = MasterBookData.GetHeaderTableName("eFact_Folios")

        Dim retVal As Integer = 0
        If BookId > 0 Then
            Dim ta As New CoreFoundation.eBook.DataLayer.CLS_HELP
            Dim taf As New CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo
            taf.Description = "AYUDA-SeriesFacturacion"
            Dim tret As Generic.List(Of CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo) = ta.FindBy(taf)
            If tret IsNot Nothing AndAlso tret.Count > 0 Then
                retVal = tret(0).Id
            Else
                taf.Field1 = "Series"
                taf.Code = String.Format("AF4-{0}", BookId)
                taf.Header1 = "Serie"
                taf.TableName = TableName
                taf.FilterId = GetOrCreateFiltroSeriesFacturacion()
                taf.Id = ta.Insert(taf)
                retVal = taf.Id
            End If
        End If

        Return retVal
    End Function

    ''' <summary>
    ''' Same flow as GetOrCreateFiltroSeriesRetenciones, for the filter described "Solo Series
    ''' Facturas" that selects series with OperationType 1.
    ''' </summary>
    Public Function GetOrCreateFiltroSeriesFacturacion() As Integer
        Try
            Dim Bookdata As New CLS_Book()
            Dim info = Bookdata.GetBook("eFact_Folios")
            Dim plantillaId As Integer = info.TemplateId

            Dim tfil As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters
            tfil.FilterDescription = "Solo Series Facturas"
            Dim tfret As Generic.List(Of CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters) = CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters.FindBy(tfil)
            If tfret IsNot Nothing AndAlso tfret.Count > 0 Then
                Return tfret(0).FilterId
            Else
                tfil.FilterDescription = "Solo Series Facturas"
                tfil.TemplateId = plantillaId
                ' Unlike the retenciones filter, no isnull is applied here; num_doc > 0 is
                ' required in the same way.
                tfil.FilterSelection = "OperationType = 1 and num_doc > 0"
                Dim tfildt As New CoreFoundation.eBook.BusinessLayer.CLS_TemplateFilters_Detail
                tfildt.VariableName = "@ftro1"
                tfildt.Concatena = "Y"
                ' The detail row binds @ftro1 to OperationType = 1, the header field defined in
                ' GetSeriesBookStructure.
                tfildt.FieldName = "OperationType"
                tfildt.FieldDescription = "Sólo Series de Facturas"
                tfildt.FieldBookType = "NUMERO"
                tfildt.SectionType = "E"
                tfildt.Operator = "="
                tfildt.DefValue = "1"
                tfil.FilterCollection = New Generic.List(Of CoreFoundation.eBook.BusinessLayer.CLS_TemplateFilters_Detail)
                tfil.FilterCollection.Add(tfildt)
                Return tfil.Save()
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Pass-through; the DAO builds this query fragment for credit-note series.
    ''' </summary>
    Public Function GetSeriesNotasCreditoQueryPart() As String
        Return m_SerieDAO.GetSeriesNotasCreditoQueryPart
    End Function
    ''' <summary>
    ''' Pass-through to the DAO's GetSeriesPAG table.
    ''' </summary>
    Public Function GetSeriesPAG() As Data.DataTable
        Return m_SerieDAO.GetSeriesPAG()
    End Function
End Class
End Namespace
