' Stores and reads print templates (a description, a report type, a report name and the report
' body) in the header table of the "eFact_PrintTemplate" book, using CLS_PrintTemplateInfo as the
' row object passed in and returned. Every query first resolves the physical table name through
' CLS_MAESTRA.GetHeaderTableName and only then builds its SQL, while Insert and Update pass field
' lists to the base class's InsertinBook and UpdateinBook. Rows come back through pGetDataObject,
' which maps columns by the FieldName constants and turns database nulls into 0 or empty strings.
' AlterTableFieldTemplate adds the template columns to the header table, and the reads and writes
' here depend on those columns existing.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Public Class CLS_PrintTemplateDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' This is the logical book name, not a table name; each method turns it into the real table
    ''' name through CLS_MAESTRA on every call.
    ''' </summary>
    Public Shared ReadOnly Property BookName()
        Get
            Return "eFact_PrintTemplate"
        End Get
    End Property

    ''' <summary>
    ''' Sends the four data fields without an Id; the value InsertinBook returns is taken as the new
    ''' key, stored on TemplateInfo and returned.
    ''' </summary>
    Public Function Insert(ByVal TemplateInfo As CLS_PrintTemplateInfo) As Integer

        Try
            Dim cFields As New List(Of CLS_FieldValues)
            With TemplateInfo
                cFields.Add(New CLS_FieldValues(CLS_PrintTemplateInfo.FieldName.Descripcion, .Descripcion, ModEnums.FieldType.Normal))
                cFields.Add(New CLS_FieldValues(CLS_PrintTemplateInfo.FieldName.ReportType, .ReportType, ModEnums.FieldType.Normal))
                cFields.Add(New CLS_FieldValues(CLS_PrintTemplateInfo.FieldName.ReportName, .ReportName, ModEnums.FieldType.Normal))
                cFields.Add(New CLS_FieldValues(CLS_PrintTemplateInfo.FieldName.Report, .Report, ModEnums.FieldType.Normal))
            End With

            Insert = InsertinBook(BookName(), cFields, Nothing)
            ' Writing the key back lets the same object go straight to Update, InsertReportLayout
            ' or FindBy, which all match rows on NUM_DOC.
            TemplateInfo.Id = Insert

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    Public Function Update(ByVal TemplateInfo As CLS_PrintTemplateInfo) As Integer

        Try
            Dim cFields As New List(Of CLS_FieldValues)
            With TemplateInfo
                cFields.Add(New CLS_FieldValues(CLS_PrintTemplateInfo.FieldName.Descripcion, .Descripcion, ModEnums.FieldType.Normal))
                cFields.Add(New CLS_FieldValues(CLS_PrintTemplateInfo.FieldName.ReportType, .ReportType, ModEnums.FieldType.Normal))
                cFields.Add(New CLS_FieldValues(CLS_PrintTemplateInfo.FieldName.ReportName, .ReportName, ModEnums.FieldType.Normal))
                cFields.Add(New CLS_FieldValues(CLS_PrintTemplateInfo.FieldName.Report, .Report, ModEnums.FieldType.Normal))
            End With

            ' Returns the caller's Id when UpdateinBook reports a count above zero and 0
            ' otherwise; for example, Id 7 with no matching row gives 0, not 7.
            Return IIf(UpdateinBook(BookName(), cFields, Nothing, TemplateInfo.Id) > 0, TemplateInfo.Id, 0)
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Looks up one template by key; it returns Nothing when no row has that NUM_DOC.
    ''' </summary>
    Public Function GetPrintTemplate(ByVal TemplateId As Integer) As CLS_PrintTemplateInfo

        Dim vHeaderTableName As String
        Dim vDataTable As DataTable
        GetPrintTemplate = Nothing

        Try
            Dim vMaestra As New CLS_MAESTRA
            vMaestra.ConnectionString = Me.ConnectionString
            vHeaderTableName = vMaestra.GetHeaderTableName(BookName())
            ' An unknown book raises its own error here, which the catch below then wraps like any
            ' other failure.
            If String.IsNullOrEmpty(vHeaderTableName) Then
                Throw New Exception(String.Format("No Existe el Libro {0}", BookName))
            Else
                ' TemplateId is an Integer, so it is formatted into the SQL directly without
                ' quoting.
                vDataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE " & CLS_PrintTemplateInfo.FieldName.Id & " = {1}", vHeaderTableName, TemplateId), Me.ConnectionString)
                If Not vDataTable Is Nothing AndAlso vDataTable.Rows.Count > 0 Then
                    GetPrintTemplate = pGetDataObject(vDataTable.Rows(0))
                End If
            End If
        Catch ex As Exception
            ' Every failure, including the missing-book error, is rethrown as a plain Exception
            ' with this prefix, so callers get only the message and not the original exception
            ' type; the message is also written to the console.
            Dim msg As String = String.Format("No se ObtenerDatos: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try

    End Function

    ''' <summary>
    ''' Looks up a template by its TemplateName column; when several rows share the name, only the
    ''' first one returned is used.
    ''' </summary>
    Public Function GetPrintTemplate(ByVal TemplateInfo As CLS_PrintTemplateInfo) As CLS_PrintTemplateInfo

        Dim vDataTable As DataTable
        Dim vHeaderTableName As String
        Dim vDataRow As DataRow
        GetPrintTemplate = Nothing

        Try
            Dim vMaestra As New CLS_MAESTRA
            vMaestra.ConnectionString = Me.ConnectionString
            vHeaderTableName = vMaestra.GetHeaderTableName(BookName())
            ' The name is trimmed and single quotes are doubled before it is embedded, so O'Brien
            ' becomes 'O''Brien' in the WHERE clause.
            vDataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE " & CLS_PrintTemplateInfo.FieldName.Descripcion & " = '{1}'", vHeaderTableName, TemplateInfo.Descripcion.Trim.Replace("'", "''")), Me.ConnectionString)
            If Not vDataTable Is Nothing Then
                If vDataTable.Rows.Count > 0 Then
                    vDataRow = vDataTable.Rows(0)
                    GetPrintTemplate = pGetDataObject(vDataRow)
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Returns every row of the header table as a raw DataTable through the base class's
    ''' ExecuteDatatable, with no parameters.
    ''' </summary>
    Public Function GetPrintTemplatesTable() As DataTable
        Try
            Dim vMaestra As New CLS_MAESTRA
            vMaestra.ConnectionString = Me.ConnectionString
            Dim vHeaderTableName As String = vMaestra.GetHeaderTableName(LibraryName:=BookName)
            Dim vSQL As String = String.Format("SELECT * FROM {0}", vHeaderTableName)
            Return Me.ExecuteDatatable(vSQL, Nothing, Nothing)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns only the rows whose TemplateName is exactly 'API_e-Factura', as a raw DataTable
    ''' rather than info objects.
    ''' </summary>
    Public Function GetTiposComprobanteTableWhitReport() As DataTable
        Try
            Dim vMaestra As New CLS_MAESTRA
            vMaestra.ConnectionString = Me.ConnectionString
            Dim vHeaderTableName As String = vMaestra.GetHeaderTableName(LibraryName:=BookName)
            Return PROCNASA.DataAccess.SqlHelper.ExecuteDatatable("SELECT * FROM " & vHeaderTableName & " WHERE TemplateName = 'API_e-Factura'", Me.ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Replaces ReportName and Report on the row that matches both ReportType and NUM_DOC, using
    ''' named parameters; the body comes from StreamReport, not TemplateInfo.Report. The result is
    ''' whatever ExecuteNonQuery returns.
    ''' </summary>
    Public Function InsertReportLayout(ByVal TemplateInfo As CLS_PrintTemplateInfo, ByVal StreamReport As String) As Integer
        Dim vHeaderTableName As String
        Dim vSQL As String
        Dim vFields As String()
        Dim vValues As Object()
        Try
            Dim vMaestra As New CLS_MAESTRA
            vMaestra.ConnectionString = Me.ConnectionString
            vHeaderTableName = vMaestra.GetHeaderTableName(LibraryName:=BookName())
            vSQL = String.Format("UPDATE {0} SET ReportName = @ReportName, Report = @Report WHERE ReportType = @ReportType AND NUM_DOC = @Id", vHeaderTableName)
            vFields = {"@ReportName", "@Report", "@ReportType", "@Id"}
            vValues = {TemplateInfo.ReportName, StreamReport, TemplateInfo.ReportType, TemplateInfo.Id}
            Return ExecuteNonQuery(vSQL, vFields, vValues)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Query by example: a new CLS_PrintTemplateInfo supplies the defaults (Id 0 and empty
    ''' strings), and each property that differs from them adds one equality test. For example, Id 0
    ''' and ReportType "PDF" give "WHERE ReportType = 'PDF'", and all defaults give no WHERE at all,
    ''' so every row is returned. A Nothing argument or no matching rows returns Nothing, not an
    ''' empty list.
    ''' </summary>
    Public Function FindBy(ByVal TemplateInfo As CLS_PrintTemplateInfo) As List(Of CLS_PrintTemplateInfo)
        Dim vWhere As String
        Dim vTemplateInfo As CLS_PrintTemplateInfo
        Dim vItem As DataRow
        FindBy = Nothing
        Try
            If Not TemplateInfo Is Nothing Then
                vTemplateInfo = New CLS_PrintTemplateInfo
                With TemplateInfo
                    vWhere = String.Empty
                    ' The empty Then branch means Id 0 adds no condition.
                    If vTemplateInfo.Id = .Id Then
                    Else
                        ' " AND " is put in front only when vWhere already holds a condition.
                        vWhere &= IIf(vWhere.Trim = String.Empty, String.Empty, " AND ") & String.Format("NUM_DOC = {0}", .Id)
                    End If
                    ' In VB a Nothing string compares equal to String.Empty, so a Nothing property
                    ' counts as unset and adds nothing.
                    If vTemplateInfo.Descripcion <> .Descripcion Then
                        vWhere &= IIf(vWhere.Trim = String.Empty, String.Empty, " AND ") & String.Format("TemplateName = '{0}'", .Descripcion.Replace("'", "''"))
                    End If
                    If vTemplateInfo.ReportType <> .ReportType Then
                        vWhere &= IIf(vWhere.Trim = String.Empty, String.Empty, " AND ") & String.Format("ReportType = '{0}'", .ReportType.Replace("'", "''"))
                    End If
                    If vTemplateInfo.ReportName <> .ReportName Then
                        vWhere &= IIf(vWhere.Trim = String.Empty, String.Empty, " AND ") & String.Format("ReportName = '{0}'", .ReportName.Replace("'", "''"))
                    End If
                    Dim vMaestra As New CLS_MAESTRA
                    vMaestra.ConnectionString = Me.ConnectionString
                    Dim vHeaderTableName As String = vMaestra.GetHeaderTableName(LibraryName:=BookName)
                    Dim dt As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} {1}", vHeaderTableName, IIf(vWhere.Trim = String.Empty, String.Empty, "WHERE " & vWhere)), Me.ConnectionString)
                    If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                        FindBy = New List(Of CLS_PrintTemplateInfo)
                        ' vTemplateInfo is reused here; its role as the default template ended
                        ' once vWhere was built.
                        For Each vItem In dt.Rows
                            vTemplateInfo = pGetDataObject(vItem)
                            FindBy.Add(vTemplateInfo)
                        Next
                    End If
                End With
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Reads all five columns by name, so a row without any one of them throws; IIf evaluates both
    ''' branches, but each branch is only a plain read of the row.
    ''' </summary>
    Private Function pGetDataObject(ByVal aDataRow As DataRow) As CLS_PrintTemplateInfo
        Try
            Dim vItem As New CLS_PrintTemplateInfo
            With vItem
                .Id = IIf(Not IsDBNull(aDataRow(CLS_PrintTemplateInfo.FieldName.Id)), aDataRow(CLS_PrintTemplateInfo.FieldName.Id), 0)
                .Descripcion = IIf(Not IsDBNull(aDataRow(CLS_PrintTemplateInfo.FieldName.Descripcion)), aDataRow(CLS_PrintTemplateInfo.FieldName.Descripcion), String.Empty)
                .ReportType = IIf(Not IsDBNull(aDataRow(CLS_PrintTemplateInfo.FieldName.ReportType)), aDataRow(CLS_PrintTemplateInfo.FieldName.ReportType), String.Empty)
                .ReportName = IIf(Not IsDBNull(aDataRow(CLS_PrintTemplateInfo.FieldName.ReportName)), aDataRow(CLS_PrintTemplateInfo.FieldName.ReportName), String.Empty)
                .Report = IIf(Not IsDBNull(aDataRow(CLS_PrintTemplateInfo.FieldName.Report)), aDataRow(CLS_PrintTemplateInfo.FieldName.Report), String.Empty)
            End With
            Return vItem
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Makes sure the template columns exist in the book's header table.
    ''' </summary>
    Public Sub AlterTableFieldTemplate()
        Try
            Dim vMaestra As New CLS_MAESTRA
            vMaestra.ConnectionString = Me.ConnectionString
            Dim vHeaderTableName As String = vMaestra.GetHeaderTableName(LibraryName:=BookName)
            ' The book's structure (CLS_PrintTemplateBAL.GetPrintTemplatesBookStructure) makes other fields than the
            ' columns this data class reads and writes: those it lacks are added.
            For Each Column As String In {CLS_PrintTemplateInfo.FieldName.Descripcion, CLS_PrintTemplateInfo.FieldName.ReportName, CLS_PrintTemplateInfo.FieldName.ReportType, CLS_PrintTemplateInfo.FieldName.Report}
                ' Each missing column is added as a nullable NVARCHAR(100), and the name is
                ' bracketed.
                If Not PROCNASA.DataAccess.SqlHelper.TableContainsColumn(vHeaderTableName, Column, Me.ConnectionString) Then PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(String.Format("ALTER TABLE {0} ADD [{1}] NVARCHAR(100) NULL", vHeaderTableName, Column), Me.ConnectionString)
            Next
            ' This runs on every call, even for a column that already exists, and widens Report to
            ' VARCHAR(MAX) right after it may have been created as NVARCHAR(100). The wider type
            ' is what lets Report hold whole layouts such as those InsertReportLayout stores.
            PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(String.Format("ALTER TABLE {0} ALTER COLUMN {1} VARCHAR(MAX) ", vHeaderTableName, CLS_PrintTemplateInfo.FieldName.Report), Me.ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

End Class

''' <summary>
''' Data holder for one template row; FindBy treats these initial values (0 and empty strings) as
''' unset.
''' </summary>
Public Class CLS_PrintTemplateInfo

    Private _Id As Integer = 0
    Private _Descripcion As String = String.Empty
    Private _ReportName As String = String.Empty
    Private _ReportType As String = String.Empty
    Private _Report As String = String.Empty

    Public Property Id() As Integer
        Get
            Return Me._Id
        End Get
        Set(ByVal Value As Integer)
            Me._Id = Value
        End Set
    End Property

    Public Property Descripcion() As String
        Get
            Return Me._Descripcion
        End Get
        Set(ByVal Value As String)
            Me._Descripcion = Value
        End Set
    End Property

    Public Property ReportName() As String
        Get
            Return Me._ReportName
        End Get
        Set(ByVal Value As String)
            Me._ReportName = Value
        End Set
    End Property

    Public Property ReportType() As String
        Get
            Return Me._ReportType
        End Get
        Set(ByVal Value As String)
            Me._ReportType = Value
        End Set
    End Property

    Public Property Report() As String
        Get
            Return Me._Report
        End Get
        Set(ByVal Value As String)
            Me._Report = Value
        End Set
    End Property

    ''' <summary>
    ''' These are the column names used by pGetDataObject, Insert and Update; Id maps to NUM_DOC and
    ''' Descripcion to TemplateName. FindBy, InsertReportLayout and
    ''' GetTiposComprobanteTableWhitReport spell the same names out as literals, so renaming a
    ''' constant means changing those queries as well.
    ''' </summary>
    Public Class FieldName
        Public Const Id As String = "NUM_DOC"
        Public Const Descripcion As String = "TemplateName"
        Public Const ReportName As String = "ReportName"
        Public Const ReportType As String = "ReportType"
        Public Const Report As String = "Report"
    End Class

End Class
