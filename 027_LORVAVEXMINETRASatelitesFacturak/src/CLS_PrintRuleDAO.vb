' Loads and saves print rules, each stored as one header row plus any number of name/value detail
' rows in a "book" keyed by the prefix constant. The physical header and detail table names are
' resolved at run time through CLS_MAESTRA, and header and detail rows are linked by a shared Id
' column. Reads query both tables and map rows into CLS_RuleInfo and its nested CLS_RuleFieldsInfo
' through the two private Fill overloads. Writes flatten a rule into lists of typed field values
' and pass them to the eBOOK InsertinBook and UpdateinBook functions. The connection string comes
' from the inherited base object.
Imports LORVAVEX.EVRERA.GLOBAL
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer


Public Class CLS_PrintRuleDAO : Inherits CLS_BaseDataObject
    ''' <summary>
    ''' Book key passed to the header and detail table-name lookups and to the insert and update
    ''' calls, so every method here works on the same pair of tables.
    ''' </summary>
    Public Const m_BookNamePrefix As String = "eFact_PrintRules"
    Public Shared ReadOnly Property BookName
        Get
            Return m_BookNamePrefix
        End Get
    End Property


#Region "DataBase access functions"

    ''' <summary>
    ''' Returns Nothing when no header row has the given Id. Any failure is rethrown as a new
    ''' exception that keeps only the message, prefixed with the method name, after writing it to
    ''' the console.
    ''' </summary>
    Public Function GetPrintRule(Id As Integer) As CLS_RuleInfo
        Dim objPrintRuleInfo As CLS_RuleInfo = Nothing

        Try

            Dim oMaestra As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Dim HeaderTableName As String = oMaestra.GetHeaderTableName(m_BookNamePrefix)
            Dim DetailTableName As String = oMaestra.GetDetailTableName(m_BookNamePrefix)

            ' Both names are needed, since a rule is read from both tables; if either is empty the
            ' throw below is caught and rewrapped by the Catch.
            If (Not String.IsNullOrEmpty(HeaderTableName)) AndAlso (Not String.IsNullOrEmpty(DetailTableName)) Then

                Dim dt As DataTable = SqlHelper.ExecuteDatatable(String.Format("select * from {0} with (nolock) where Id = {1}", HeaderTableName, Id), Me.ConnectionString)
                ' Detail rows share the header's Id, so for Id 5 this reads header row 5 and every
                ' detail row whose Id is 5.
                Dim dtFields As DataTable = SqlHelper.ExecuteDatatable(String.Format("select * from {0} with (nolock) where Id = {1}", DetailTableName, Id), Me.ConnectionString)

                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    objPrintRuleInfo = New CLS_RuleInfo

                    ' Only the first matching header row is mapped; detail rows are attached only
                    ' when a header exists.
                    Me.Fill(objPrintRuleInfo, dt.Rows(0))

                    If dtFields IsNot Nothing AndAlso dtFields.Rows.Count > 0 Then
                        For Each dr As DataRow In dtFields.Rows
                            Dim RuleFieldsInfo As New CLS_RuleInfo.CLS_RuleFieldsInfo
                            Me.Fill(RuleFieldsInfo, dr)
                            objPrintRuleInfo.Rules.Add(RuleFieldsInfo)
                        Next
                    End If

                End If
            Else
                Throw New Exception(String.Format("No se pudo generar el nombre para el libro de ({0})", m_BookNamePrefix))
            End If

        Catch ex As Exception
            Dim msg = String.Format("Error en GetPrintRule: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try

        Return objPrintRuleInfo
    End Function

    ''' <summary>
    ''' The header columns are sent in a fixed order, with the numeric ones tagged DoubleType, and
    ''' each detail becomes its own two-field list. The result is whatever InsertinBook returns, and
    ''' exceptions propagate to the caller.
    ''' </summary>
    Public Function Insert(RuleInfo As CLS_RuleInfo) As Integer
        Try
            Dim Fields As New List(Of CLS_FieldValues)
            With RuleInfo
                Fields.Add(New CLS_FieldValues("Nombre", .Nombre, ModEnums.FieldType.StringType))
                Fields.Add(New CLS_FieldValues("PrinterName", .PrinterName, ModEnums.FieldType.StringType))
                Fields.Add(New CLS_FieldValues("TemplateId", .TemplateId, ModEnums.FieldType.DoubleType))
                Fields.Add(New CLS_FieldValues("Copias", .Copias, ModEnums.FieldType.DoubleType))
                Fields.Add(New CLS_FieldValues("Orden", .Orden, ModEnums.FieldType.DoubleType))
                Fields.Add(New CLS_FieldValues("Prioridad", .Prioridad, ModEnums.FieldType.DoubleType))
            End With

            ' The list is always created, so a rule with no details still passes an empty detail
            ' list and writes only its header.
            Dim Rules As List(Of List(Of CLS_FieldValues)) = Nothing : Rules = New List(Of List(Of CLS_FieldValues))
            Dim DetailFields As List(Of CLS_FieldValues)

            For Each RuleFieldsInfo As CLS_RuleInfo.CLS_RuleFieldsInfo In RuleInfo.Rules
                DetailFields = New List(Of CLS_FieldValues)
                With RuleFieldsInfo
                    DetailFields.Add(New CLS_FieldValues("RuleFieldName", .RuleFieldName, ModEnums.FieldType.StringType))
                    DetailFields.Add(New CLS_FieldValues("RuleFieldValue", .RuleFieldValue, ModEnums.FieldType.StringType))
                End With
                Rules.Add(DetailFields)
            Next

            Return CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(m_BookNamePrefix, Fields, Rules)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Builds the same header and detail lists as Insert; the only difference is that RuleInfo.Id
    ''' is passed so UpdateinBook can target the existing record.
    ''' </summary>
    Public Function Update(RuleInfo As CLS_RuleInfo) As Integer
        Try
            Dim Fields As New List(Of CLS_FieldValues)
            With RuleInfo
                Fields.Add(New CLS_FieldValues("Nombre", .Nombre, ModEnums.FieldType.StringType))
                Fields.Add(New CLS_FieldValues("PrinterName", .PrinterName, ModEnums.FieldType.StringType))
                Fields.Add(New CLS_FieldValues("TemplateId", .TemplateId, ModEnums.FieldType.DoubleType))
                Fields.Add(New CLS_FieldValues("Copias", .Copias, ModEnums.FieldType.DoubleType))
                Fields.Add(New CLS_FieldValues("Orden", .Orden, ModEnums.FieldType.DoubleType))
                Fields.Add(New CLS_FieldValues("Prioridad", .Prioridad, ModEnums.FieldType.DoubleType))
            End With

            Dim Rules As List(Of List(Of CLS_FieldValues)) = Nothing : Rules = New List(Of List(Of CLS_FieldValues))
            Dim DetailFields As List(Of CLS_FieldValues)

            For Each RuleFieldsInfo As CLS_RuleInfo.CLS_RuleFieldsInfo In RuleInfo.Rules
                DetailFields = New List(Of CLS_FieldValues)
                With RuleFieldsInfo
                    DetailFields.Add(New CLS_FieldValues("RuleFieldName", .RuleFieldName, ModEnums.FieldType.StringType))
                    DetailFields.Add(New CLS_FieldValues("RuleFieldValue", .RuleFieldValue, ModEnums.FieldType.StringType))
                End With
                Rules.Add(DetailFields)
            Next

            ' The detail list is rebuilt entirely from RuleInfo.Rules, so it reflects the rule's
            ' current detail set in its present order.
            Return CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(m_BookNamePrefix, Fields, Rules, RuleInfo.Id)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function Delete(RuleInfo As CLS_RuleInfo) As Integer

    End Function

    ''' <summary>
    ''' Returns only the raw header rows with no details attached, read through the inherited
    ''' ExecuteDatatable instead of SqlHelper.
    ''' </summary>
    Public Function GetPrintRuleTable() As DataTable
        Try
            Dim oMaestra As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Dim HeaderTableName As String = oMaestra.GetHeaderTableName(m_BookNamePrefix)

            Dim sql As String
            Dim dr As DataTable

            sql = String.Format("select *from {0} with (nolock)", HeaderTableName)
            dr = Me.ExecuteDatatable(sql, Nothing, Nothing)
            Return dr
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns Nothing, not an empty list, when a table name is empty or the header table has no
    ''' rows. The whole detail table is read once and split per rule in memory, so the query count
    ''' stays at two regardless of how many rules exist.
    ''' </summary>
    Public Function GetPrintRuleList() As List(Of CLS_RuleInfo)
        Dim RuleInfoList As List(Of CLS_RuleInfo) = Nothing

        Try
            Dim oMaestra As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Dim HeaderTableName As String = oMaestra.GetHeaderTableName(m_BookNamePrefix)
            Dim DetailTableName As String = oMaestra.GetDetailTableName(m_BookNamePrefix)

            If (Not String.IsNullOrEmpty(HeaderTableName)) AndAlso (Not String.IsNullOrEmpty(DetailTableName)) Then


                Dim dt As DataTable = SqlHelper.ExecuteDatatable(String.Format("select * from {0} with (nolock)", HeaderTableName), Me.ConnectionString)
                Dim dtFields As DataTable = SqlHelper.ExecuteDatatable(String.Format("select * from {0} with (nolock)", DetailTableName), Me.ConnectionString)
                Dim drwfields As DataRow()

                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    Dim objPrintRuleInfo As CLS_RuleInfo
                    Dim RulefieldsInfo As CLS_RuleInfo.CLS_RuleFieldsInfo

                    RuleInfoList = New List(Of CLS_RuleInfo)

                    For Each dr As DataRow In dt.Rows
                        objPrintRuleInfo = New CLS_RuleInfo

                        Me.Fill(objPrintRuleInfo, dr)

                        ' Filters the cached detail rows by the header's Id with no sort, current
                        ' rows only; for Id 3 the filter is "Id=3", and a rule with no matching
                        ' rows keeps an empty Rules list.
                        drwfields = dtFields.Select(String.Format("Id={0}", objPrintRuleInfo.Id), System.String.Empty, DataViewRowState.CurrentRows)

                        If drwfields IsNot Nothing AndAlso drwfields.Length > 0 Then
                            For Each drDetail As DataRow In drwfields
                                RulefieldsInfo = New CLS_RuleInfo.CLS_RuleFieldsInfo
                                Me.Fill(RulefieldsInfo, drDetail)
                                objPrintRuleInfo.Rules.Add(RulefieldsInfo)
                            Next
                        End If

                        ' Every header row yields one rule, so the list has as many entries as the
                        ' header table has rows.
                        RuleInfoList.Add(objPrintRuleInfo)
                    Next

                End If
            End If

        Catch ex As Exception
            Throw ex
        End Try

        Return RuleInfoList
    End Function

#End Region

#Region "Fill functions"

    ''' <summary>
    ''' Id, Copias, Orden and Prioridad are assigned only when the column is not DBNull, so
    ''' otherwise they keep the object's existing values. The string columns use ToString, which
    ''' turns DBNull into an empty string, and only Nombre is trimmed. A missing column makes the
    ''' row indexer throw, and the Catch then rewraps it.
    ''' </summary>
    Private Sub Fill(RuleInfo As CLS_RuleInfo, Row As DataRow)
        Try
            If Row IsNot Nothing Then

                If RuleInfo Is Nothing Then
                    RuleInfo = New CLS_RuleInfo
                End If

                With RuleInfo
                    If Not IsDBNull(Row("Id")) Then
                        ' Assigned straight from the Object value, relying on Visual Basic's
                        ' implicit conversion to the property type.
                        .Id = Row("Id")
                    End If

                    If Not IsDBNull(Row("Copias")) Then
                        .Copias = Row("Copias")
                    End If

                    If Not IsDBNull(Row("Orden")) Then
                        .Orden = Row("Orden")
                    End If

                    .Nombre = Row("Nombre").ToString.Trim
                    .PrinterName = Row("PrinterName").ToString
                    ' TemplateId is stored from its string form, while Insert and Update send it
                    ' back tagged DoubleType.
                    .TemplateId = Row("TemplateId").ToString

                    If Not IsDBNull(Row("Prioridad")) Then
                        .Prioridad = Row("Prioridad")
                    End If

                End With
            Else
                Throw New Exception("No se puede llenar la informacion por que se reifirio un objeto nulo.")
            End If
        Catch ex As Exception
            ' The wrapper keeps only the inner message with a "Fill" prefix, so GetPrintRule's own
            ' Catch wraps it a second time.
            Dim msg = String.Format("Fill {0}: ", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Sub

    ''' <summary>
    ''' Both detail columns are read as trimmed strings, so a DBNull name or value becomes an empty
    ''' string rather than raising an error.
    ''' </summary>
    Private Sub Fill(RuleFieldsInfo As CLS_RuleInfo.CLS_RuleFieldsInfo, Row As DataRow)
        Try
            If Row IsNot Nothing Then

                If RuleFieldsInfo Is Nothing Then
                    RuleFieldsInfo = New CLS_RuleInfo.CLS_RuleFieldsInfo
                End If

                With RuleFieldsInfo
                    .RuleFieldName = Row("RuleFieldName").ToString.Trim
                    .RuleFieldValue = Row("RuleFieldValue").ToString.Trim
                End With
            Else
                Throw New Exception("No se puede llenar la informacion por que se reifirio un objeto nulo.")
            End If
        Catch ex As Exception
            Dim msg = String.Format("Fill {0}: ", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Sub

#End Region

End Class
