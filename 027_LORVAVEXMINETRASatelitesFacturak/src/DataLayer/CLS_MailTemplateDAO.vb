' Stores and reads mail template records for the book "cf_tb_mail_template". Each record holds an
' operation type, a display name, an address, a subject, a body, four delivery flags and a report
' id. Insert and Update hand field/value lists to the eBOOK book functions. The reading methods
' and UpdateReceptorEmail instead resolve the physical header table through CLS_MAESTRA and run
' SQL text through SqlHelper with the inherited ConnectionString. GetEntityObject is the shared
' converter from a row to an object for every reader. CheckFields aligns the header table columns
' with the expected field list, and VerifyDefaultTemplatesCfg makes sure each comprobante type has
' a template, inserting defaults or upgrading an untouched default body.
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Log
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums
Imports LORVAVEX.EVRERA.DataAccess

Namespace DataLayer
Public Class CLS_MailTemplateDAO
    Inherits CLS_BaseDataObject

#Region "PUBLIC SHARED CLASS "

    ''' <summary>
    ''' Logical book identifier that Insert, Update and CheckFields pass to the book layer. The
    ''' reading methods repeat the same literal when resolving the table name, so changing only this
    ''' value would make writes and reads target different books.
    ''' </summary>
    Public Shared ReadOnly Property BookName() As String
        Get
            Return "cf_tb_mail_template"
        End Get
    End Property

#End Region

#Region " INSERT "

    ''' <summary>
    ''' Builds the column list in a fixed order: Operation_Type, the four text fields, four flags,
    ''' then Send_Id_Report. Every value is sent as a string tagged with its field type. No
    ''' Id_Mail_Template is supplied, so the key of the new record is left to the book layer, and
    ''' the method returns whatever InsertinBook returns.
    ''' </summary>
    Public Function Insert(ByVal TemplateInfo As CLS_MailTemplateInfo) As Integer

        Try

            Dim Values As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)

            Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Operation_Type", CStr(TemplateInfo.OperationType), ModEnums.FieldType.Int))
            Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("DisplayName", TemplateInfo.DisplayName, ModEnums.FieldType.Text))
            Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Email", TemplateInfo.Email, ModEnums.FieldType.Text))
            Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Subject", TemplateInfo.Subject, ModEnums.FieldType.Text))
            Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Body", TemplateInfo.Body, ModEnums.FieldType.Text))
            ' IIf returns an Object, and CStr turns it into text; for example SendPdfFile = True
            ' becomes "1" and False becomes "0". The same mapping is used for the other three
            ' flags.
            Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Send_Pdf_File", CStr(IIf(TemplateInfo.SendPdfFile, 1, 0)), ModEnums.FieldType.Int))
            Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Send_Xml_File", CStr(IIf(TemplateInfo.SendXmlFile, 1, 0)), ModEnums.FieldType.Int))
            Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Send_By_WebService", CStr(IIf(TemplateInfo.SendByWebService, 1, 0)), ModEnums.FieldType.Int))
            Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Send_By_Outlook", CStr(IIf(TemplateInfo.SendByOutlook, 1, 0)), ModEnums.FieldType.Int))
            ' SendIdReport is written as its numeric text without any range check.
            Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Send_Id_Report", CStr(TemplateInfo.SendIdReport), ModEnums.FieldType.Int))

            Return CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(CLS_MailTemplateDAO.BookName, Values, Nothing)

        Catch ex As Exception

            Throw ex

        End Try

    End Function

#End Region

#Region " UPDATE "

    ''' <summary>
    ''' Uses the same field list as Insert, but with Id_Mail_Template placed first. The same Id is
    ''' also passed separately to UpdateinBook to pick the record, so TemplateInfo.Id must belong to
    ''' the record that is meant to change.
    ''' </summary>
    Public Function Update(ByVal TemplateInfo As CLS_MailTemplateInfo) As Integer

        Try

            Dim Values As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)

            ' Id goes in both the field list and the record selector argument below; the two must
            ' stay equal.
            Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Id_Mail_Template", CStr(TemplateInfo.Id), ModEnums.FieldType.Int))
            Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Operation_Type", CStr(TemplateInfo.OperationType), ModEnums.FieldType.Int))
            Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("DisplayName", TemplateInfo.DisplayName, ModEnums.FieldType.Text))
            Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Email", TemplateInfo.Email, ModEnums.FieldType.Text))
            Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Subject", TemplateInfo.Subject, ModEnums.FieldType.Text))
            Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Body", TemplateInfo.Body, ModEnums.FieldType.Text))
            Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Send_Pdf_File", CStr(IIf(TemplateInfo.SendPdfFile, 1, 0)), ModEnums.FieldType.Int))
            Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Send_Xml_File", CStr(IIf(TemplateInfo.SendXmlFile, 1, 0)), ModEnums.FieldType.Int))
            Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Send_By_WebService", CStr(IIf(TemplateInfo.SendByWebService, 1, 0)), ModEnums.FieldType.Int))
            Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Send_By_Outlook", CStr(IIf(TemplateInfo.SendByOutlook, 1, 0)), ModEnums.FieldType.Int))
            Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Send_Id_Report", CStr(TemplateInfo.SendIdReport), ModEnums.FieldType.Int))

            Return CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(CLS_MailTemplateDAO.BookName, Values, Nothing, TemplateInfo.Id)

        Catch ex As Exception

            Throw ex

        End Try

    End Function

#End Region

#Region " UPDATE RECEPTOR EMAIL "

    ''' <summary>
    ''' Writes the same Email into every row of the mail template header table, because the UPDATE
    ''' has no WHERE clause. For example, calling it with "ops@example" leaves every operation type
    ''' with that one address.
    ''' </summary>
    Public Function UpdateReceptorEmail(ByVal Email As String) As Integer

        Try

            Dim ClientBO As New CLS_MAESTRA
            ClientBO.ConnectionString = ConnectionString

            ' The physical table name comes from CLS_MAESTRA at runtime instead of from BookName,
            ' and it is placed straight into the SQL text.
            Dim MailTablename As String = ClientBO.GetHeaderTableName("cf_tb_mail_template")

            ' A Nothing Email becomes an empty string. Single quotes are doubled so they survive
            ' inside the SQL literal: "o'neil" is sent as 'o''neil' and stored as o'neil.
            ' ExecuteScalar's result is not used.
            SqlHelper.ExecuteScalar(String.Format("UPDATE {0} SET Email='{1}'", MailTablename, If(Email, String.Empty).Replace("'", "''")), ConnectionString)

        Catch ex As Exception

            Throw ex

        End Try

    End Function

#End Region

#Region " GET ENTITY OBJECT "

    ''' <summary>
    ''' Maps one DataRow to a CLS_MailTemplateInfo. Text columns go through ToString and Trim, so a
    ''' DBNull becomes "". Numeric columns are read only when they are not DBNull; otherwise the
    ''' property keeps whatever value the new object already had. Every column named here must exist
    ''' in the row, or the indexer throws and the catch below wraps the error.
    ''' </summary>
    Public Function GetEntityObject(ByVal Row As System.Data.DataRow) As CLS_MailTemplateInfo

        Try

            If Row IsNot Nothing Then

                Dim TemplateInfo As New CLS_MailTemplateInfo

                With TemplateInfo

                    .Body = Row("Body").ToString.Trim
                    .DisplayName = Row("DisplayName").ToString.Trim
                    .Email = Row("Email").ToString.Trim

                    ' Id is parsed from the trimmed text, so a stored value " 12 " gives 12. Text
                    ' that is not an integer makes CInt throw.
                    If Not IsDBNull(Row("Id_Mail_Template")) Then
                        .Id = CInt(Row("Id_Mail_Template").ToString.Trim)
                    End If

                    If Not IsDBNull(Row("Operation_Type")) Then
                        ' The trimmed text is assigned as is; any conversion depends on the type
                        ' of the OperationType property.
                        .OperationType = Row("Operation_Type").ToString.Trim
                    End If

                    ' The flags are not symmetric. Send_Pdf_File and Send_Xml_File are only ever
                    ' set to False, when the column holds 0. Send_By_WebService and
                    ' Send_By_Outlook are only ever set to True, when the column holds 1. Any
                    ' other value leaves the flag as the object was created.
                    If Not IsDBNull(Row("Send_Pdf_File")) Then
                        ' The Object returned by the row is compared with 0 through late binding,
                        ' so numeric column types such as bit, tinyint or int all compare by
                        ' value.
                        If Row("Send_Pdf_File") = 0 Then
                            .SendPdfFile = False
                        End If
                    End If

                    If Not IsDBNull(Row("Send_Xml_File")) Then
                        If Row("Send_Xml_File") = 0 Then
                            .SendXmlFile = False
                        End If
                    End If

                    .Subject = Row("Subject").ToString.Trim

                    If Not IsDBNull(Row("Send_By_WebService")) Then
                        If Row("Send_By_WebService") = 1 Then
                            .SendByWebService = True
                        End If
                    End If

                    If Not IsDBNull(Row("Send_By_Outlook")) Then
                        If Row("Send_By_Outlook") = 1 Then
                            .SendByOutlook = True
                        End If
                    End If

                    If Not IsDBNull(Row("Send_Id_Report")) Then
                        ' Parsed the same way as Id; a DBNull leaves SendIdReport at its initial
                        ' value.
                        .SendIdReport = CInt(Row("Send_Id_Report").ToString.Trim)
                    End If

                End With

                Return TemplateInfo

            Else

                ' A Nothing row is refused here, and the catch below rewraps this exception like
                ' any other failure.
                Throw New Exception("No se puede convertir un Registro Nulo a Objeto")

            End If

        Catch ex As Exception

            ' Every failure, including the one for a null row, leaves as a new plain Exception
            ' whose message is "Unexpected error Message:[...]", and the same text is written to
            ' the console. Callers get only the message text; the original exception type and
            ' stack are not attached.
            Dim ErrorMsg As String = String.Format("Unexpected error Message:[{0}]", ex.Message)
            Console.WriteLine(ErrorMsg)
            Throw New Exception(ErrorMsg)

        End Try

    End Function

#End Region

#Region " GET MAIL TEMPLATE BY TIPO COMPROBANTE "

    ''' <summary>
    ''' Selects the templates whose Operation_Type equals TipoInfo.Id and converts only the first
    ''' row returned. If several rows match, the result is whichever the database lists first. It
    ''' returns Nothing both when the query yields no table and when it yields no rows.
    ''' </summary>
    Public Function GetMailTemplateByTipoComprobante(ByVal TipoInfo As CLS_TipoComprobanteInfo) As CLS_MailTemplateInfo

        Dim Datatable As System.Data.DataTable
        Dim Row As System.Data.DataRow

        Try

            Dim ClientBO As New CLS_MAESTRA
            ClientBO.ConnectionString = ConnectionString

            Dim MailTablename As String = ClientBO.GetHeaderTableName("cf_tb_mail_template")

            ' TipoInfo.Id is formatted into the SQL as a bare number. A Nothing TipoInfo raises a
            ' NullReferenceException, which the catch rethrows.
            Datatable = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE Operation_Type = {1}", MailTablename, TipoInfo.Id), ConnectionString)

            If Datatable IsNot Nothing Then
                If Datatable.Rows.Count > 0 Then
                    Row = Datatable.Rows(0)
                    Return GetEntityObject(Row)
                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If

        Catch ex As Exception

            Throw ex

        End Try

    End Function

#End Region

#Region " GET DOCUMENTOS BY OPERATION TYPE "

    ''' <summary>
    ''' The OperationType text is converted with CLng before the query, so "3" is queried as 3 and
    ''' non-numeric text throws InvalidCastException. When nothing matches, the method returns
    ''' Nothing rather than an empty list, unlike GetMailTemplates, so callers must check for
    ''' Nothing.
    ''' </summary>
    Public Function GetMailTemplatesByOperationType(ByVal OperationType As String) As List(Of CLS_MailTemplateInfo)

        Dim Datatable As System.Data.DataTable
        Dim ListaTemplates As List(Of CLS_MailTemplateInfo)

        Try

            Dim ClientBO As New CLS_MAESTRA
            ClientBO.ConnectionString = ConnectionString

            Dim MailTablename As String = ClientBO.GetHeaderTableName("cf_tb_mail_template")

            ListaTemplates = New List(Of CLS_MailTemplateInfo)

            Datatable = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE Operation_Type = {1}", MailTablename, CLng(OperationType)), ConnectionString)

            If Datatable IsNot Nothing Then
                If Datatable.Rows.Count > 0 Then
                    ' A row that GetEntityObject cannot convert aborts the whole method, and no
                    ' partial list is returned.
                    For Each Row As System.Data.DataRow In Datatable.Rows
                        ListaTemplates.Add(GetEntityObject(Row))
                    Next

                    Return ListaTemplates

                End If

            End If

            Return Nothing

        Catch ex As Exception

            Throw ex

        End Try

    End Function

#End Region

#Region " GET DOCUMENTOS "

    ''' <summary>
    ''' Returns every row as a template. The list is created before the checks, so an empty table or
    ''' a Nothing table gives an empty list, never Nothing. VerifyDefaultTemplatesCfg calls Find on
    ''' the result and depends on this.
    ''' </summary>
    Public Function GetMailTemplates() As List(Of CLS_MailTemplateInfo)

        Dim Datatable As System.Data.DataTable
        Dim ListaTemplates As List(Of CLS_MailTemplateInfo)

        Try

            Dim ClientBO As New CLS_MAESTRA
            ClientBO.ConnectionString = ConnectionString

            Dim MailTablename As String = ClientBO.GetHeaderTableName("cf_tb_mail_template")

            Datatable = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0}", MailTablename), ConnectionString)

            ListaTemplates = New List(Of CLS_MailTemplateInfo)

            If Datatable IsNot Nothing Then
                If Datatable.Rows.Count > 0 Then
                    For Each Row As System.Data.DataRow In Datatable.Rows
                        ListaTemplates.Add(GetEntityObject(Row))
                    Next
                End If
            End If

            Return ListaTemplates

        Catch ex As Exception

            Throw ex

        End Try

    End Function

#End Region

#Region " CHECK FIELDS "

    Public Function CheckFields() As Integer

        Dim SqlFieldName As String
        Dim TemplateFieldName As String
        Dim TemplateFieldUI As String
        Dim Datatable As System.Data.DataTable
        Dim ColCount As Integer
        Dim ClientBO As CLS_MAESTRA
        Dim HeaderTablename As String

        Dim AddCommand As String = String.Empty
        Dim UpdateCommand As String = String.Empty

        Try

            ' Only the column names of this schema are used, to decide which fields are missing.
            Datatable = GetHeaderTableSchema(CLS_MailTemplateDAO.BookName)

            ' ColCount counts the field rows registered for this book. It guards the block below
            ' and is also passed to every CheckFieldinTemplate call.
            ColCount = CInt(SqlHelper.ExecuteScalar(String.Format("SELECT COUNT(*) FROM cf_tb_fields WHERE Id_Book = '{0}'", CLS_MailTemplateDAO.BookName), ConnectionString))

            ClientBO = New CLS_MAESTRA
            ClientBO.ConnectionString = ConnectionString
            HeaderTablename = ClientBO.GetHeaderTableName(CLS_MailTemplateDAO.BookName)

            If Datatable IsNot Nothing Then
                If Datatable.Columns.Count > 0 Then
                    If ColCount > 0 Then

                        Dim j As Integer = 0

                        SqlFieldName = "Operation_Type"
                        TemplateFieldName = String.Format("@{0}", SqlFieldName)
                        TemplateFieldUI = "[#DATA:Operation_Type#]"

                        If Not Datatable.Columns.Contains(SqlFieldName) Then
                            ' Trace with Email and Body missing: AddCommand goes from "" to
                            ' "@Email" and then to "@Email, @Body". The comma is added only when
                            ' the text is not already empty.
                            AddCommand &= IIf(AddCommand.Trim = String.Empty, TemplateFieldName, ", " & TemplateFieldName)
                        End If

                        ' UpdateCommand collects all nine fields whether or not they exist, and
                        ' ends as "Operation_Type = Operation_Type, DisplayName = DisplayName,
                        ' ..., Send_Id_Report = Send_Id_Report".
                        UpdateCommand &= IIf(UpdateCommand.Trim = String.Empty, String.Format("{0} = {0}", SqlFieldName), String.Format(", {0} = {0}", SqlFieldName))

                        ' This call has a different argument list from the later ones: the name
                        ' appears twice, followed by 112, True, 0 and a caption. The later calls
                        ' pass only the index, type, name, ColCount, UI tag and a length.
                        MOD_Funciones.CheckFieldinTemplate(j, FieldType.Numero, SqlFieldName, SqlFieldName, ColCount, TemplateFieldUI, 20, 112, True, 0, "Campo Tipo Comprobante")

                        j += 1

                        SqlFieldName = "DisplayName"
                        TemplateFieldName = String.Format("@{0}", SqlFieldName)
                        TemplateFieldUI = "[#DATA:DisplayName#]"

                        If Not Datatable.Columns.Contains(SqlFieldName) Then
                            AddCommand &= IIf(AddCommand.Trim = String.Empty, TemplateFieldName, ", " & TemplateFieldName)
                        End If

                        UpdateCommand &= IIf(UpdateCommand.Trim = String.Empty, String.Format("{0} = {0}", SqlFieldName), String.Format(", {0} = {0}", SqlFieldName))

                        ' The lengths passed are 100 for DisplayName, 150 for Email, 200 for
                        ' Subject and 8000 for Body, and 50 for each of the remaining fields. j
                        ' must go up after each field so every call gets its own position.
                        MOD_Funciones.CheckFieldinTemplate(j, FieldType.Texto, SqlFieldName, ColCount, TemplateFieldUI, 100)

                        j += 1

                        SqlFieldName = "Email"
                        TemplateFieldName = String.Format("@{0}", SqlFieldName)
                        TemplateFieldUI = "[#DATA:Email#]"

                        If Not Datatable.Columns.Contains(SqlFieldName) Then
                            AddCommand &= IIf(AddCommand.Trim = String.Empty, TemplateFieldName, ", " & TemplateFieldName)
                        End If

                        UpdateCommand &= IIf(UpdateCommand.Trim = String.Empty, String.Format("{0} = {0}", SqlFieldName), String.Format(", {0} = {0}", SqlFieldName))

                        MOD_Funciones.CheckFieldinTemplate(j, FieldType.Texto, SqlFieldName, ColCount, TemplateFieldUI, 150)

                        j += 1

                        SqlFieldName = "Subject"
                        TemplateFieldName = String.Format("@{0}", SqlFieldName)
                        TemplateFieldUI = "[#DATA:Subject#]"

                        If Not Datatable.Columns.Contains(SqlFieldName) Then
                            AddCommand &= IIf(AddCommand.Trim = String.Empty, TemplateFieldName, ", " & TemplateFieldName)
                        End If

                        UpdateCommand &= IIf(UpdateCommand.Trim = String.Empty, String.Format("{0} = {0}", SqlFieldName), String.Format(", {0} = {0}", SqlFieldName))

                        MOD_Funciones.CheckFieldinTemplate(j, FieldType.Texto, SqlFieldName, ColCount, TemplateFieldUI, 200)

                        j += 1

                        SqlFieldName = "Body"
                        TemplateFieldName = String.Format("@{0}", SqlFieldName)
                        TemplateFieldUI = "[#DATA:Body#]"

                        If Not Datatable.Columns.Contains(SqlFieldName) Then
                            AddCommand &= IIf(AddCommand.Trim = String.Empty, TemplateFieldName, ", " & TemplateFieldName)
                        End If

                        UpdateCommand &= IIf(UpdateCommand.Trim = String.Empty, String.Format("{0} = {0}", SqlFieldName), String.Format(", {0} = {0}", SqlFieldName))

                        MOD_Funciones.CheckFieldinTemplate(j, FieldType.Texto, SqlFieldName, ColCount, TemplateFieldUI, 8000)

                        j += 1

                        SqlFieldName = "Send_Pdf_File"
                        TemplateFieldName = String.Format("@{0}", SqlFieldName)
                        TemplateFieldUI = "[#CHECK:Send_Pdf_File#]"

                        If Not Datatable.Columns.Contains(SqlFieldName) Then
                            AddCommand &= IIf(AddCommand.Trim = String.Empty, TemplateFieldName, ", " & TemplateFieldName)
                        End If

                        UpdateCommand &= IIf(UpdateCommand.Trim = String.Empty, String.Format("{0} = {0}", SqlFieldName), String.Format(", {0} = {0}", SqlFieldName))

                        MOD_Funciones.CheckFieldinTemplate(j, FieldType.Numero, SqlFieldName, ColCount, TemplateFieldUI, 50)

                        j += 1

                        SqlFieldName = "Send_Xml_File"
                        TemplateFieldName = String.Format("@{0}", SqlFieldName)
                        TemplateFieldUI = "[#CHECK:Send_Xml_File#]"

                        If Not Datatable.Columns.Contains(SqlFieldName) Then
                            AddCommand &= IIf(AddCommand.Trim = String.Empty, TemplateFieldName, ", " & TemplateFieldName)
                        End If

                        UpdateCommand &= IIf(UpdateCommand.Trim = String.Empty, String.Format("{0} = {0}", SqlFieldName), String.Format(", {0} = {0}", SqlFieldName))

                        MOD_Funciones.CheckFieldinTemplate(j, FieldType.Numero, SqlFieldName, ColCount, TemplateFieldUI, 50)

                        j += 1

                        SqlFieldName = "Send_By_WebService"
                        TemplateFieldName = String.Format("@{0}", SqlFieldName)
                        TemplateFieldUI = "[#CHECK:Send_By_WebService#]"

                        If Not Datatable.Columns.Contains(SqlFieldName) Then
                            AddCommand &= IIf(AddCommand.Trim = String.Empty, TemplateFieldName, ", " & TemplateFieldName)
                        End If

                        UpdateCommand &= IIf(UpdateCommand.Trim = String.Empty, String.Format("{0} = {0}", SqlFieldName), String.Format(", {0} = {0}", SqlFieldName))

                        MOD_Funciones.CheckFieldinTemplate(j, FieldType.Numero, SqlFieldName, ColCount, TemplateFieldUI, 50)

                        j += 1

                        SqlFieldName = "Send_By_Outlook"
                        TemplateFieldName = String.Format("@{0}", SqlFieldName)
                        TemplateFieldUI = "[#CHECK:Send_By_Outlook#]"

                        If Not Datatable.Columns.Contains(SqlFieldName) Then
                            AddCommand &= IIf(AddCommand.Trim = String.Empty, TemplateFieldName, ", " & TemplateFieldName)
                        End If

                        UpdateCommand &= IIf(UpdateCommand.Trim = String.Empty, String.Format("{0} = {0}", SqlFieldName), String.Format(", {0} = {0}", SqlFieldName))

                        MOD_Funciones.CheckFieldinTemplate(j, FieldType.Numero, SqlFieldName, ColCount, TemplateFieldUI, 50)

                        j += 1

                        SqlFieldName = "Send_Id_Report"
                        TemplateFieldName = String.Format("@{0}", SqlFieldName)
                        TemplateFieldUI = "[#CHECK:Send_Id_Report#]"

                        If Not Datatable.Columns.Contains(SqlFieldName) Then
                            AddCommand &= IIf(AddCommand.Trim = String.Empty, TemplateFieldName, ", " & TemplateFieldName)
                        End If

                        UpdateCommand &= IIf(UpdateCommand.Trim = String.Empty, String.Format("{0} = {0}", SqlFieldName), String.Format(", {0} = {0}", SqlFieldName))

                        MOD_Funciones.CheckFieldinTemplate(j, FieldType.Numero, SqlFieldName, ColCount, TemplateFieldUI, 50)

                        ' The ALTER TABLE runs only when at least one field was missing from the
                        ' schema. The table name is looked up again with the same book name used
                        ' at the start.
                        If AddCommand.Trim <> String.Empty Then
                            HeaderTablename = ClientBO.GetHeaderTableName(CLS_MailTemplateDAO.BookName)
                            SqlHelper.ExecuteNonQuery(String.Format("ALTER TABLE {0} ADD {1}", HeaderTablename, AddCommand), ConnectionString)
                        End If

                        ' This statement runs whenever the guards above passed, even if no column
                        ' was added, and it names all nine columns. Each of them must therefore
                        ' exist by this point.
                        SqlHelper.ExecuteNonQuery(String.Format("UPDATE {0} SET {1}", HeaderTablename, UpdateCommand), ConnectionString)

                    End If
                End If
            End If

        Catch ex As Exception

            ' Wraps errors the same way GetEntityObject does, so schema or SQL failures reach
            ' callers as message text only.
            Dim ErrorMsg As String = String.Format("Unexpected error Message:[{0}]", ex.Message)
            Console.WriteLine(ErrorMsg)
            Throw New Exception(ErrorMsg)

        End Try

    End Function

#End Region

    ''' <summary>
    ''' For each comprobante type it builds a candidate with OperationType set to the type's Id and
    ''' Email set to the configured SmtpLogin, then looks for an existing template with the
    ''' candidate's FindBy. If none is found, the candidate is inserted with its other properties as
    ''' CLS_MailTemplateInfo sets them. If one is found with a positive Id, it is rewritten only
    ''' when its body still equals the old default, so bodies that users edited are left alone.
    ''' </summary>
    Public Shared Sub VerifyDefaultTemplatesCfg()

        Try

            Dim ConfBO As New CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration

            Dim TipoServ As New CLS_TipoComprobanteDAO

            Dim TipoComprobantes As List(Of CLS_TipoComprobanteInfo) = TipoServ.GetTiposComprobante

            Dim TemplateBO As New CLS_MailTemplateDAO
            ' The templates are loaded once, before the loop. Templates inserted during the loop
            ' are not added to this list, so later Find calls search only the original set.
            Dim Templates As List(Of CLS_MailTemplateInfo) = TemplateBO.GetMailTemplates

            ' From this configuration only SmtpLogin is used, as the address for newly inserted
            ' templates.
            Dim ConfCFD As CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo = ConfBO.GetConfig

            Dim Template As CLS_MailTemplateInfo

            Dim NewTemplate As CLS_MailTemplateInfo

            For Each TipoComprobante As CLS_TipoComprobanteInfo In TipoComprobantes

                NewTemplate = New CLS_MailTemplateInfo
                NewTemplate.OperationType = TipoComprobante.Id
                NewTemplate.Email = ConfCFD.SmtpLogin

                ' FindBy is bound to NewTemplate and used as the predicate. What counts as a match
                ' is decided by CLS_MailTemplateInfo.FindBy, and only the first match is taken.
                Template = Templates.Find(AddressOf NewTemplate.FindBy)
                If Template Is Nothing Then

                    TemplateBO.Insert(NewTemplate)

                ElseIf Template.Id > 0 Then

                    ' The comparison ignores case and trims only the stored body. For example, a
                    ' stored "  Hello  " matches a default of "hello", but an extra space inside
                    ' the default text would stop the match.
                    If String.Compare(Template.Body.Trim, Template.GetDefaultEmailBody, True) = 0 Then

                        ' Only the body changes; Update writes back every other field exactly as
                        ' it was read.
                        Template.Body = Template.GetDefaultEmailBody2012
                        TemplateBO.Update(Template)

                    End If

                End If

            Next

        Catch ex As Exception

            Dim ErrorMsg As String = String.Format("Unexpected error Message:[{0}]", ex.Message)
            Console.WriteLine(ErrorMsg)
            Throw New Exception(ErrorMsg)

        End Try

    End Sub

End Class
End Namespace
