' Reads and maintains rows of the RIBBON_CONFIG table, which forms a tree through FN_Parent_Id:
' items hang under groups and groups hang under pages, as the three-way self-join in
' GetPageConfiguration shows. Each method builds its SQL as text and runs it through SqlHelper on
' ConnectionString, which the constructor takes from CONFIG. Text values are quoted by doubling
' single quotes, and numbers are inlined as they are. The insert methods return the new row's id,
' and the update methods return the caller's Id. The cleanup methods delete stale items and empty
' groups or pages, and RibbonRemoveItems writes its delete statement to a log file before running
' it.
Imports System.Data.SqlClient
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.[GLOBAL]

Namespace Estuder.DataLayer
  Partial Public Class CLS_RibbonConfiguration

    Private DataAdapter As SqlDataAdapter
    Private CommandBuilder As SqlCommandBuilder

    ''' <summary>
    ''' ConnectionString stays Nothing when CONFIG is missing or its Estuder connection string is
    ''' empty, so in that case callers must set the property before running any query.
    ''' </summary>
    Sub New()
      If CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(CONFIG.EstuderConnectionString) Then
        Me.ConnectionString = CONFIG.EstuderConnectionString
      End If
    End Sub

    ''' <summary>
    ''' Every method uses this connection string except RibbonRemoveEmptyGroups, which reads
    ''' CONFIG.EstuderConnectionString directly.
    ''' </summary>
    Public Property ConnectionString As String

#Region "+++ GENERALES +++"
    ''' <summary>
    ''' Returns every row of the PA_VISTA_PANTALLAS_AYUDA view with no filter.
    ''' </summary>
    Public Function GetSimpleTable() As DataTable
      Return SqlHelper.ExecuteDatatable("select * from PA_VISTA_PANTALLAS_AYUDA", Me.ConnectionString)
    End Function

    ''' <summary>
    ''' Puts the title, the id aliased under the FN_CODE name and an empty string aliased under the
    ''' FN_ICON name ahead of all table columns, for rows of item type 0 sorted by title.
    ''' </summary>
    Public Function GetUnassignedOptionMenu() As DataTable
      Dim sqlText As New StringBuilder("Select " & FN_TITLE & ", " & FN_ID & " " & FN_CODE & ", '' " & FN_ICON & ", " & TABLE & ".* from " & TABLE & " where [" & FN_ITEM_TYPE & "] = 0")
      sqlText.AppendLine()
      sqlText.AppendLine("Order by [" & FN_TITLE & "]")
      Return SqlHelper.ExecuteDatatable(sqlText.ToString(), Me.ConnectionString)
    End Function

    ''' <summary>
    ''' Counts rows of type 0 whose title and code both equal PageName, but the NOT EXISTS makes the
    ''' count zero whenever a row of type 0 with that title sits at FN_Parent_Id 0. Example: a row
    ''' "Sales"/"Sales" under parent 5 gives True, and adding a "Sales" row at parent 0 makes it
    ''' False. Doubling quotes turns O'Neil into 'O''Neil'.
    ''' </summary>
    Public Function PageAlreadyExists(ByVal PageName As String) As Boolean
      Dim sqlText As New StringBuilder
      sqlText.AppendLine($"Select count(*) from [RIBBON_CONFIG] where [{Me.FN_TITLE}] = '{Replace(PageName, "'", "''")}' and [{Me.FN_CODE}] = '{Replace(PageName, "'", "''")}' and [{Me.FN_ITEM_TYPE}] = {0}")
      sqlText.AppendLine($"and not exists(select * from [RIBBON_CONFIG] where [{Me.FN_TITLE}] = '{Replace(PageName, "'", "''")}' and [{Me.FN_ITEM_TYPE}] = {0} and [FN_Parent_Id] = 0)")
      sqlText.AppendLine($"--PageName")
      sqlText.AppendLine($"--Page Without group")

      Dim result As Object = SqlHelper.ExecuteScalar(sqlText.ToString(), Me.ConnectionString)
      ' A Nothing or non-numeric scalar falls through to False.
      If result IsNot Nothing Then
        If IsNumeric(result) Then
          Return CInt(result) > 0
        End If
      End If
      Return False
    End Function

    ''' <summary>
    ''' Runs SqlQueryGetMenu with only a newline appended.
    ''' </summary>
    Public Function GetOptionMenu() As DataTable
      Dim sqlText As New StringBuilder(SqlQueryGetMenu)
      sqlText.AppendLine()
      Return SqlHelper.ExecuteDatatable(sqlText.ToString(), Me.ConnectionString)
    End Function

    ''' <summary>
    ''' Appends SET assignments to SQLQueryUpdate, so that text must end right before the first
    ''' assignment. Unlike UpdateParent, this also writes FN_ITEM_ID from MenuOptionId. It returns
    ''' the Id passed in rather than anything from the database, and returns 0 for Nothing input.
    ''' </summary>
    Public Function UpdateChild(RibbonConfigurationInfo As CLS_RibbonConfigurationInfo) As Integer
      Try
        If RibbonConfigurationInfo IsNot Nothing Then
          With RibbonConfigurationInfo
            Dim sqlText As New StringBuilder(SQLQueryUpdate)
            sqlText.AppendLine()
            ' Every assignment except the last ends with a comma, so the list stays valid up to
            ' the where clause.
            sqlText.AppendLine($"{Me.FN_PARENT_ID} = { .ParentId},")
            sqlText.AppendLine($"{Me.FN_TITLE} = '{Replace( .Descripcion, "'", "''")}',")
            sqlText.AppendLine($"{Me.FN_ORDER} = { .Order},")
            sqlText.AppendLine($"{Me.FN_ITEM_TYPE} = { .ItemType},")
            sqlText.AppendLine($"{Me.FN_CODE} = '{Replace( .ProgramCode, "'", "''")}',")
            sqlText.AppendLine($"{Me.FN_ITEM_ID} = { .MenuOptionId}")
            sqlText.AppendLine($"where {Me.FN_ID} = { .Id}")

            SqlHelper.ExecuteScalar(sqlText.ToString(), Me.ConnectionString)

            Return RibbonConfigurationInfo.Id
          End With
        Else
          Return 0
        End If
      Catch ex As Exception
        ' Any failure is rethrown as a plain Exception that keeps only the original message text.
        Throw New Exception($"Error updating RibbonConfigurationInfo {ex.Message}")
      End Try
    End Function

    ''' <summary>
    ''' Appends a values list in the order parent, title, menu option, order, item type, code, so
    ''' the column list in SQLQueryInsert must follow that order. The scalar the query returns
    ''' becomes the result, and Nothing input returns 0.
    ''' </summary>
    Public Function InsertChild(RibbonConfigurationInfo As CLS_RibbonConfigurationInfo) As Integer
      Dim result As Integer = 0
      If RibbonConfigurationInfo IsNot Nothing Then
        With RibbonConfigurationInfo
          Dim sqlText As String = SQLQueryInsert
          sqlText &= $"values({ .ParentId}, '{Replace( .Descripcion, "'", "''")}', { .MenuOptionId}, { .Order}, { .ItemType}, '{Replace( .ProgramCode, "'", "''")}')"
          result = SqlHelper.ExecuteScalar(sqlText, Me.ConnectionString)
        End With
      End If
      Return result
    End Function

    ''' <summary>
    ''' Matches UpdateChild but leaves FN_ITEM_ID untouched, so here the code assignment is the last
    ''' one and has no trailing comma.
    ''' </summary>
    Public Function UpdateParent(RibbonConfigurationInfo As CLS_RibbonConfigurationInfo) As Integer
      Try
        If RibbonConfigurationInfo IsNot Nothing Then
          With RibbonConfigurationInfo
            Dim sqlText As New StringBuilder(SQLQueryUpdate)
            sqlText.AppendLine()
            sqlText.AppendLine($"{Me.FN_PARENT_ID} = { .ParentId},")
            sqlText.AppendLine($"{Me.FN_TITLE} = '{Replace( .Descripcion, "'", "''")}',")
            sqlText.AppendLine($"{Me.FN_ORDER} = { .Order},")
            sqlText.AppendLine($"{Me.FN_ITEM_TYPE} = { .ItemType},")
            sqlText.AppendLine($"{Me.FN_CODE} = '{Replace( .ProgramCode, "'", "''")}'")
            sqlText.AppendLine($"where {Me.FN_ID} = { .Id}")

            SqlHelper.ExecuteScalar(sqlText.ToString(), Me.ConnectionString)

            Return RibbonConfigurationInfo.Id
          End With
        Else
          Return 0
        End If
      Catch ex As Exception
        Throw New Exception($"Error updating RibbonConfigurationInfo {ex.Message}")
      End Try
    End Function

    ''' <summary>
    ''' Inserts a page or group row without a menu option id. The OUTPUT clause sends back the
    ''' generated FN_Id as the scalar that becomes the result.
    ''' </summary>
    Public Function InsertParent(RibbonConfigurationInfo As CLS_RibbonConfigurationInfo) As Integer
      Dim result As Integer = 0
      If RibbonConfigurationInfo IsNot Nothing Then
        With RibbonConfigurationInfo
          Dim sqlText As String
          sqlText = "
insert into RIBBON_CONFIG([FN_Parent_Id], [FN_Name], [FN_Order], [FN_ItemType], [FN_Code]) output inserted.[FN_Id]
"
          sqlText &= $"values({ .ParentId}, '{Replace( .Descripcion, "'", "''")}', { .Order}, { .ItemType}, '{Replace( .ProgramCode, "'", "''")}')
"
          result = SqlHelper.ExecuteScalar(sqlText, Me.ConnectionString)
        End With
      End If
      Return result
    End Function

    ''' <summary>
    ''' Overload that reads FN_VisiblePantalla for one screen and program code using parameters. A
    ''' Nothing Opcion is sent as DBNull, and the scalar is converted implicitly to Integer.
    ''' </summary>
    Public Function GetOptionMenu(Opcion, ProgramCode) As Integer
      Dim sqlText As String = "
select FN_VisiblePantalla from PA_VISTA_PANTALLAS_AYUDA
where FN_ProgramCode = @ProgramCode and FN_IdPantalla = @Opcion
"
      Using cmd As New SqlCommand(sqlText)
        cmd.Parameters.AddWithValue("@ProgramCode", Convert.ToString(ProgramCode))
        cmd.Parameters.AddWithValue("@Opcion", If(Opcion, DBNull.Value))
        Return SqlHelper.ExecuteScalar(cmd, Me.ConnectionString)
      End Using
    End Function

    ''' <summary>
    ''' f is the item, e its parent group and p the group's parent page. Only items of type 0 are
    ''' kept, under the named page and only when that page's FN_Order is nonzero, optionally
    ''' filtered on the item's code, and they are sorted by group order then item order. Example:
    ''' page Home (order 1) with group Edit (order 2) holding items of order 3 and 1 lists order 1
    ''' first, each row carrying Page Home and Group Edit. A blank PageName returns Nothing without
    ''' querying.
    ''' </summary>
    Public Function GetPageConfiguration(PageName As String, Optional ProgramCode As String = Nothing)
      If String.IsNullOrWhiteSpace(PageName) Then
        Return Nothing
      Else
        Dim flt_ProgramCode As String = String.Empty
        If Not String.IsNullOrWhiteSpace(ProgramCode) Then
          flt_ProgramCode = $"and f.[FN_Code] = '{Replace(ProgramCode, "'", "''")}'"
        End If

        Dim sqlText As String = String.Empty
        sqlText &= $"select 
f.*,
p.[FN_Name] as [Page],
e.[FN_Name] as [Group]
from [RIBBON_CONFIG] f
inner join [RIBBON_CONFIG] e on(e.[FN_Id] = f.[FN_Parent_Id])
inner join [RIBBON_CONFIG] p on(p.[FN_Id] = e.[FN_Parent_Id]){vbCrLf}"
        sqlText &= $"where p.[FN_Name] = '{Replace(PageName, "'", "''")}' {flt_ProgramCode}{vbCrLf}"
        sqlText &= $"and f.[FN_ItemType] = 0{vbCrLf}"
        sqlText &= $"and p.[FN_Order] != 0{vbCrLf}"
        sqlText &= $"order by e.[FN_Order], f.[FN_Order]{vbCrLf}"
        sqlText &= ";"

        Return SqlHelper.ExecuteDatatable(sqlText, Me.ConnectionString)
      End If
    End Function

#Region " Desarrollo - Personalización de las opciones "
    ''' <summary>
    ''' Returns the FN_Id of the row that matches code, item type, name and parent all at once, with
    ''' the values filled into the placeholders by String.Format.
    ''' </summary>
    Public Function RibbonGetElementId(ProgramCode As String, ItemType As Integer, Description As String, ParentId As Integer)
      Dim sqlText As String = "Select [FN_Id] from [RIBBON_CONFIG] where [FN_Code] = '{0}' and [FN_ItemType] = {1} and [FN_Name] = '{2}' and [FN_Parent_Id] = {3}"
      Dim params(3) As Object
      params(0) = Replace(ProgramCode, "'", "''")
      params(1) = ItemType
      params(2) = Replace(Description, "'", "''")
      params(3) = ParentId
      Return SqlHelper.ExecuteScalar(String.Format(sqlText, params), Me.ConnectionString)
    End Function

    ''' <summary>
    ''' A column name cannot be a SQL parameter, so it is formatted inside brackets with ] doubled
    ''' to ]]; only Id is parameterized. The method opens its own connection, and Using closes it
    ''' once ExecuteScalar returns.
    ''' </summary>
    Public Function RibbonGetFieldValue(Id, FieldName)
      Dim sqlText As String = "select [{0}] from [RIBBON_CONFIG] where [FN_Id] = @Id"
      Using cn As New SqlConnection(Me.ConnectionString), cmd As New SqlCommand(String.Format(sqlText, Convert.ToString(FieldName).Replace("]", "]]")), cn)
        cmd.Parameters.AddWithValue("@Id", If(Id, DBNull.Value))
        cn.Open()
        Return cmd.ExecuteScalar()
      End Using
    End Function

    ''' <summary>
    ''' Order and Id are formatted into the text as they are, so both must render as SQL numbers.
    ''' The method returns whatever SqlHelper.ExecuteNonQuery returns.
    ''' </summary>
    Public Function RibbonUpdateOrder(Id, Order)
      Dim sqlText As String = "update [RIBBON_CONFIG] set [FN_Order] = {0} where [FN_Id] = {1}"
      Return SqlHelper.ExecuteNonQuery(String.Format(sqlText, Order, Id), Me.ConnectionString)
    End Function

    ''' <summary>
    ''' Formats Id into sqlGetById and maps only the first row. A Nothing or empty table returns
    ''' Nothing, and errors are rethrown using sqlGetByIdError as the message template.
    ''' </summary>
    Public Function RibbonGetElementById(Id As Integer) As CLS_RibbonConfigurationInfo
      Try
        Dim results As DataTable = SqlHelper.ExecuteDatatable(String.Format(sqlGetById, Id), Me.ConnectionString)
        If results IsNot Nothing Then
          If results.Rows.Count > 0 Then
            Return GetEntityObject(results.Rows(0))
          End If
        End If
        Return Nothing
      Catch ex As Exception
        Throw New Exception(String.Format(sqlGetByIdError, ex.Message))
      End Try
    End Function

    ''' <summary>
    ''' DBNull becomes 0 for numeric properties and Nothing for text. Values are assigned through
    ''' implicit conversion, so a column that fails to convert is rethrown with sqlGetEntityError.
    ''' </summary>
    Public Function GetEntityObject(Row As DataRow) As CLS_RibbonConfigurationInfo
      Try
        If Row IsNot Nothing Then
          Dim o As New CLS_RibbonConfigurationInfo
          o.Id = IIf(Row(FN_ID) IsNot DBNull.Value, Row(FN_ID), 0)
          o.Descripcion = IIf(Row(FN_TITLE) IsNot DBNull.Value, Row(FN_TITLE), Nothing)
          o.ItemType = IIf(Row(FN_ITEM_TYPE) IsNot DBNull.Value, Row(FN_ITEM_TYPE), 0)
          o.Order = IIf(Row(FN_ORDER) IsNot DBNull.Value, Row(FN_ORDER), 0)
          o.MenuOptionId = IIf(Row(FN_ITEM_ID) IsNot DBNull.Value, Row(FN_ITEM_ID), 0)
          o.ParentId = IIf(Row(FN_PARENT_ID) IsNot DBNull.Value, Row(FN_PARENT_ID), 0)
          o.ProgramCode = IIf(Row(FN_CODE) IsNot DBNull.Value, Row(FN_CODE), Nothing)
          Return o
        Else
          Return Nothing
        End If
      Catch ex As Exception
        Throw New Exception(String.Format(sqlGetEntityError, ex.Message))
      End Try
    End Function

    ''' <summary>
    ''' Joins three SQL fragments into one batch, with PageId formatted into the middle fragment.
    ''' </summary>
    Public Sub RibbonRemoveEmptyGroups(PageId As Integer)
      Dim query As String = String.Empty
      query &= SqlQueryEntityGroupDelete
      query &= String.Format(SqlQueryEntitivGroupsPages, PageId)
      query &= SqlroupsDeleteEnd

      Dim result As Integer = SqlHelper.ExecuteNonQuery(query, CONFIG.EstuderConnectionString)
    End Sub

    ''' <summary>
    ''' Deletes children of GroupId that have a nonzero item type and zero FN_ItemChildren, unless
    ''' their name is in the list. Example: the list {Save, Open} becomes not in('Save', 'Open'). A
    ''' Nothing or empty list becomes not in(''), which removes every such child whose name is not
    ''' empty.
    ''' </summary>
    Public Sub RibbonRemoveMissingItems(GroupId As Integer, CurrentOptionsList As List(Of String))
      Dim flt_CurrentOptions As String = String.Empty
      If CurrentOptionsList IsNot Nothing Then
        If CurrentOptionsList.Count > 0 Then
          For Each strId As String In CurrentOptionsList
            ' The separator is added only once at least one name is already in the list.
            If Not String.IsNullOrWhiteSpace(flt_CurrentOptions) Then
              flt_CurrentOptions &= ", "
            End If
            flt_CurrentOptions &= $"'{Replace(strId, "'", "''")}'"
          Next
        End If
      End If
      If String.IsNullOrWhiteSpace(flt_CurrentOptions) Then
        flt_CurrentOptions = "''"
      End If

      Dim query As String = String.Empty
      query &= $"delete from [RIBBON_CONFIG] where [FN_Parent_Id] = {GroupId} and [FN_ItemType] != 0{vbCrLf}"
      query &= $" and [FN_ItemChildren] = 0{vbCrLf}"
      query &= $" and [FN_Name] not in({flt_CurrentOptions}){vbCrLf}"
      query &= ";"

      SqlHelper.ExecuteNonQuery(query, Me.ConnectionString)
    End Sub

    ''' <summary>
    ''' Sets the code on every row whose parent is PageId, with quotes doubled in ProgramCode.
    ''' </summary>
    Public Sub RibbonFixGroupProgramCode(PageId As Integer, ProgramCode As String)
      Dim sqlText As String = "Update [" & TABLE & "] set [" & FN_CODE & "] = '{0}' where [" & FN_PARENT_ID & "] = {1}"
      SqlHelper.ExecuteNonQuery(String.Format(sqlText, Replace(ProgramCode, "'", "''"), PageId), Me.ConnectionString)
    End Sub

    ''' <summary>
    ''' With no order by, which matching row supplies the code is not fixed. An ItemId of zero or
    ''' less returns Nothing without querying.
    ''' </summary>
    Public Function FindProgramCodeItem(ItemId As Integer) As String
      Try
        If ItemId > 0 Then
          Return SqlHelper.ExecuteScalar(String.Format("select top 1 [" & FN_CODE & "] from [" & TABLE & "] where [" & FN_ITEM_ID & "] = {0}", ItemId), Me.ConnectionString)
        Else
          Return Nothing
        End If
      Catch ex As Exception
        Throw New Exception($"Error FindProgramCodeItem: {ex.Message}")
      End Try
    End Function

    ''' <summary>
    ''' Joins the integer ids into a comma list for SqlQueryRibbonRemoveItems. The final SQL is
    ''' written to the log file before it runs, so the log holds it even if the delete fails. A
    ''' Nothing or empty list does nothing.
    ''' </summary>
    Public Sub RibbonRemoveItems(CurrentOptionsList As List(Of Integer))
      Try
        If CurrentOptionsList IsNot Nothing Then
          If CurrentOptionsList.Count > 0 Then
            Dim newStringOptions As String = String.Join(", ", CurrentOptionsList.ToArray())
            Dim sqlText As String = String.Format(SqlQueryRibbonRemoveItems, newStringOptions)
            CLS_FileAccess.WriteTextFile(CONFIG.File_Log_DropMissingOptions, sqlText)
            SqlHelper.ExecuteNonQuery(sqlText, Me.ConnectionString)
          End If
        End If
      Catch ex As Exception
        Throw New Exception(String.Format(SqlQueryRibbonError, ex.Message))
      End Try
    End Sub

    ''' <summary>
    ''' Same as the overload above, but Parent fills placeholder {0} as given and the id list fills
    ''' {1} of SqlQueryRibbonRemoveItemsParent.
    ''' </summary>
    Public Sub RibbonRemoveItems(Parent As String, CurrentOptionsList As List(Of Integer))
      Try
        If CurrentOptionsList IsNot Nothing Then
          If CurrentOptionsList.Count > 0 Then
            Dim newStringOptions As String = String.Join(", ", CurrentOptionsList.ToArray())
            Dim sqlText As String = String.Format(SqlQueryRibbonRemoveItemsParent, Parent, newStringOptions)
            CLS_FileAccess.WriteTextFile(CONFIG.File_Log_DropMissingOptions, sqlText)
            SqlHelper.ExecuteNonQuery(sqlText, Me.ConnectionString)
          End If
        End If
      Catch ex As Exception
        Throw New Exception(String.Format(SqlQueryRibbonError, ex.Message))
      End Try
    End Sub

    ''' <summary>
    ''' Runs the empty-page delete first and then the empty-group delete as two separate calls. If
    ''' either fails, the error is rethrown using SqlDeleteEmptyPagesAndGroupsError as the template.
    ''' </summary>
    Public Sub RibbonRemoveEmtyPagesAndGroups()
      Try
        SqlHelper.ExecuteNonQuery(SqlQueryRibbonDeletEmptyPages, Me.ConnectionString)
        SqlHelper.ExecuteNonQuery(SqlQueryRibbonDeletEmptyGroups, Me.ConnectionString)
      Catch ex As Exception
        Throw New Exception(String.Format(SqlDeleteEmptyPagesAndGroupsError, ex.Message))
      End Try
    End Sub
#End Region
#End Region

  End Class

End Namespace
