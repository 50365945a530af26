' Data access for the operation-type book: Insert and Update send the description and CFD type to
' the book functions, and the read methods resolve the physical table name through CLS_MAESTRA and
' map each DataRow to a CLS_TipoOperacionInfo through GetTipoOperacion. CheckFields adds missing
' columns to the header table and then calls VerifyDefaultCFDTypes. That method loads every row
' once through GetTiposComprobante and inserts each default type that the in-memory Find does not
' match. FindBy builds a WHERE clause only from the fields that differ from a new object's
' defaults.
Option Explicit On

Imports System.Text
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entities
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entities.G_Entidades
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLogic.ModEnums
Imports LORVAVEX.EVRERA.DataAccess

Namespace DataLayer
    ''' <summary>
    ''' Every query here reads ConnectionString, which this class never sets, so it must hold a
    ''' usable value before any database method is called.
    ''' </summary>
    Public Class CLS_TipoOperacionDAO
        Inherits CLS_BaseDataObject

        Public Const m_BookNamePrefix As String = "eFact_TipoOperacion"
        Public Const BindingName As String = "Binding-eFact_TipoOperacion"

        ''' <summary>
        ''' Returns the prefix constant unchanged, so the book name and m_BookNamePrefix are always
        ''' the same string.
        ''' </summary>
        Public Shared ReadOnly Property BookName() As String
            Get
                Return m_BookNamePrefix
            End Get
        End Property

#Region "Base de datos"

        ''' <summary>
        ''' The field names and types sent here, Descripcion as plain text and Tipo_CFD as a number,
        ''' must match the columns that CheckFields creates; Update sends the same list, so keep the
        ''' two in step.
        ''' </summary>
        Public Function Insert(TipoInfo As CLS_TipoOperacionInfo) As Integer

            Try
                Dim lstFieldValues As New List(Of CLS_FieldValues)

                lstFieldValues.Add(
                    New CLS_FieldValues("Descripcion",
                                        TipoInfo.TypeDescription))

                lstFieldValues.Add(
                    New CLS_FieldValues("Tipo_CFD",
                                        TipoInfo.CFDType, ModEnums.FieldType.Numero))

                ' The third argument is passed as Nothing, and the caller receives whatever
                ' integer InsertinBook returns.
                Return Functions.InsertinBook(BookName, lstFieldValues, Nothing, ConnectionString)

            Catch ex As Exception

                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Sends the same two fields as Insert and uses TipoInfo.Id to choose the record, so an
        ''' Info built without an Id reaches UpdateinBook with that property's default value.
        ''' </summary>
        Public Function Update(TipoInfo As CLS_TipoOperacionInfo) As Integer

            Try
                Dim lstFieldValues As New List(Of CLS_FieldValues)

                lstFieldValues.Add(
                    New CLS_FieldValues("Descripcion",
                                        TipoInfo.TypeDescription))

                lstFieldValues.Add(
                    New CLS_FieldValues("Tipo_CFD",
                                        TipoInfo.CFDType, ModEnums.FieldType.Numero))

                Return Functions.UpdateinBook(BookName, lstFieldValues, Nothing, TipoInfo.Id, ConnectionString)

            Catch ex As Exception

                Throw ex
            End Try
        End Function

        Public Function CheckFields() As Integer

            Try
                Dim BaseDAO As New CLS_BaseDataObject
                ' The template schema is read from the book definition, and the row count comes
                ' from the physical table named by CLS_MAESTRA.
                Dim dtTemplate As DataTable = MOD_Funciones.GetHeaderTableSchema(BookName)

                Dim Maestra As New CLS_MAESTRA With {
                    .ConnectionString = ConnectionString
                }

                Dim TableName As String = Maestra.GetHeaderTableName(BookName)
                Dim queryTotal As String = $"SELECT COUNT(*) FROM {TableName}"
                Dim TotalRecords As Integer = BaseDAO.ExecuteScalar(queryTotal, Nothing, Nothing)

                Dim AlterTableScript As String = String.Empty

                ' Columns are checked only when the template has at least one column and the table
                ' already holds rows; otherwise the code goes straight to the defaults check.
                If dtTemplate IsNot Nothing AndAlso dtTemplate.Columns.Count > 0 AndAlso TotalRecords > 0 Then

                    Dim FieldIndex As Integer = 0
                    Dim FieldName As String = "Descripcion"

                    Dim msgCreated As String = "Se creó la columna 'Descripcion' en la plantilla eFact_TipoOperacion"

                    If Not dtTemplate.Columns.Contains(FieldName) Then

                        ' Each missing column adds its definition to one comma-separated list, so
                        ' if both columns are missing the script becomes "Descripcion NVARCHAR(50)
                        ' NULL, Tipo_CFD FLOAT NULL" and is applied by a single ALTER TABLE.
                        AlterTableScript &= IIf(AlterTableScript.Trim() = String.Empty, FieldName & " NVARCHAR(50) NULL", ", " & FieldName & " NVARCHAR(50) NULL")

                    End If

                    ' Runs whether or not the column existed, using position 0 with length 50 for
                    ' the text field and position 1 with length 0 for the numeric one.
                    MOD_Funciones.CheckFieldinTemplate(FieldIndex, Facturak.FieldType.Texto, FieldName, TotalRecords, msgCreated, 50)
                    FieldIndex += 1

                    FieldName = "Tipo_CFD"

                    msgCreated = "Se creó la columna 'Tipo_CFD' en la plantilla eFact_TipoOperacion"

                    If Not dtTemplate.Columns.Contains(FieldName) Then

                        ' The column is FLOAT, so GetTipoOperacion reads Tipo_CFD as a Double.
                        AlterTableScript &= IIf(AlterTableScript.Trim() = String.Empty, FieldName & " FLOAT NULL", ", " & FieldName & " FLOAT NULL")

                    End If

                    MOD_Funciones.CheckFieldinTemplate(FieldIndex, Facturak.FieldType.Numero, FieldName, TotalRecords, msgCreated, 0)

                    If AlterTableScript.Trim() <> String.Empty Then

                        Dim Query = $"ALTER TABLE {TableName} ADD {AlterTableScript}"

                        BaseDAO.ExecuteNonQuery(Query, Nothing, Nothing)

                    End If

                End If

                ' Runs after the column check, outside the If, so the defaults are verified even
                ' when the column check was skipped.
                VerifyDefaultCFDTypes()

            Catch ex As Exception

                Throw ex
            End Try
        End Function

        Public Function GetTiposOperacionesTable() As DataTable

            Try
                Dim Maestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                Dim TableName As String = Maestra.GetHeaderTableName(BookName)

                ' Returns every row with no filter, and the table name is resolved again on each
                ' call.
                Return SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0}", TableName), ConnectionString)

            Catch ex As Exception

                Throw ex
            End Try
        End Function

        Public Function GetTipoOperacionByTypeCFD(CFDType As TypeCFD) As CLS_TipoOperacionInfo

            Try
                Dim Maestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                Dim TableName As String = Maestra.GetHeaderTableName(BookName)

                ' The enum is converted to its integer value and placed directly in the WHERE
                ' clause, and only the first matching row is mapped.
                Dim dtTiposOperacion As DataTable = SqlHelper.ExecuteDatatable($"SELECT * FROM {TableName} WHERE Tipo_CFD = {Convert.ToInt32(CFDType)}", ConnectionString)

                If dtTiposOperacion.Rows.Count > 0 Then

                    Return GetTipoOperacion(dtTiposOperacion.Rows(0))

                Else

                    ' Returning Nothing rather than raising an exception means callers must test
                    ' the result before using it.
                    Return Nothing

                End If

            Catch ex As Exception

                Throw ex

            End Try
        End Function

        ''' <summary>
        ''' Runs the same query through the supplied transaction command instead of opening a call
        ''' on ConnectionString, and the table name is still resolved through a new CLS_MAESTRA.
        ''' </summary>
        Public Function GetTipoOperacionByTypeCFD(CFDType As TypeCFD, Transaccion As CLS_SqlCommandWithTransaction) As CLS_TipoOperacionInfo

            Try
                Dim Maestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                Dim TableName As String = Maestra.GetHeaderTableName(BookName)

                Dim Query As String = $"SELECT * FROM {TableName} WHERE Tipo_CFD = {Convert.ToInt32(CFDType)}"
                Dim dtTiposOperacion As DataTable = Transaccion.ExecuteScalar(Query)

                If dtTiposOperacion.Rows.Count > 0 Then

                    Return GetTipoOperacion(dtTiposOperacion.Rows(0))

                Else

                    Return Nothing

                End If

            Catch ex As Exception

                Throw ex
            End Try
        End Function

#End Region

#Region "Procedimientos auxiliares"

        ''' <summary>
        ''' Each column is copied only when it is not DBNull, so a null column leaves the matching
        ''' property at the value a new CLS_TipoOperacionInfo starts with.
        ''' </summary>
        Public Function GetTipoOperacion(Row As DataRow) As CLS_TipoOperacionInfo

            Try
                Dim TipoOperacionInfo As New CLS_TipoOperacionInfo

                With TipoOperacionInfo

                    If Not IsDBNull(Row(SchemaFieldName.Identificador)) Then

                        .Id = CType(Row(SchemaFieldName.Identificador), Integer)

                    End If

                    If Not IsDBNull(Row(EFACT_TIPO_OPERACION_SchemaFieldName.Descripcion)) Then

                        .TypeDescription = CType(Row(EFACT_TIPO_OPERACION_SchemaFieldName.Descripcion), String)

                    End If

                    If Not IsDBNull(Row(EFACT_TIPO_OPERACION_SchemaFieldName.Tipo_CFD)) Then

                        .CFDType = CType(Row(EFACT_TIPO_OPERACION_SchemaFieldName.Tipo_CFD), Double)

                    End If

                End With

                Return TipoOperacionInfo

            Catch ex As Exception

                ' Any failure is rethrown as a new Exception that carries only the message text,
                ' after that text is written to the console.
                Dim Mensaje As String = $"Excepcion al obtener el tipo de operación {ex.Message}"

                Console.WriteLine(Mensaje)

                Throw New Exception(Mensaje)

            End Try
        End Function

#End Region

#Region "Consultas"

        ''' <summary>
        ''' Returns an empty list, not Nothing, when the table has no rows, which lets
        ''' VerifyDefaultCFDTypes call Find on it without a null check.
        ''' </summary>
        Public Function GetTiposComprobante() As List(Of CLS_TipoOperacionInfo)

            Try

                Dim TiposComprobante As New List(Of CLS_TipoOperacionInfo)

                Dim dtTiposComprobante As DataTable = GetTiposOperacionesTable()

                If Not dtTiposComprobante Is Nothing Then

                    If dtTiposComprobante.Rows.Count > 0 Then

                        For Each Row As DataRow In dtTiposComprobante.Rows

                            Dim Tipo As CLS_TipoOperacionInfo = GetTipoOperacion(Row)

                            TiposComprobante.Add(Tipo)

                        Next

                    End If
                End If

                Return TiposComprobante

            Catch ex As Exception

                Throw ex
            End Try
        End Function

        Public Function FindBy(TipoOperacion As CLS_TipoOperacionInfo) As List(Of CLS_TipoOperacionInfo)

            Try
                ' Stays Nothing unless the query returns at least one row, so an empty result or
                ' an empty table name gives Nothing rather than an empty list.
                Dim TiposOperacion As List(Of CLS_TipoOperacionInfo) = Nothing

                If Not TipoOperacion Is Nothing Then

                    Dim Predeterminado As New CLS_TipoOperacionInfo

                    ' Starting the clause with "1 = 1" lets each filter add " AND ..." without
                    ' tracking whether it is the first one, and the query stays valid when no
                    ' filter is added.
                    Dim Query As New Text.StringBuilder("1 = 1 ")

                    With TipoOperacion

                        ' A filter is added only when the value differs from the default of a
                        ' freshly built Info; the description is compared after trimming and
                        ' without regard to case.
                        If String.Compare(.TypeDescription.Trim(), Predeterminado.TypeDescription.Trim(), True) <> 0 Then

                            ' Matches any description that contains the text, with single quotes
                            ' doubled so a value such as O'Brien stays inside the string literal.
                            Query.Append(String.Format(" AND {0} LIKE '%{1}%' ", EFACT_TIPO_OPERACION_SchemaFieldName.Descripcion, TipoOperacion.TypeDescription.Replace("'", "''")))

                        End If

                        If .CFDType <> Predeterminado.CFDType Then

                            Query.Append(String.Format(" AND {0} = {1} ", EFACT_TIPO_OPERACION_SchemaFieldName.Tipo_CFD, TipoOperacion.CFDType))

                        End If
                    End With

                    Dim Maestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                    Dim TableName As String = Maestra.GetHeaderTableName(BookName)

                    If Not String.IsNullOrEmpty(TableName) Then

                        Dim dtTiposOperacion As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE {1}", TableName, Query.ToString()), ConnectionString)

                        If Not dtTiposOperacion Is Nothing AndAlso dtTiposOperacion.Rows.Count > 0 Then

                            TiposOperacion = New List(Of CLS_TipoOperacionInfo)

                            For Each Row As DataRow In dtTiposOperacion.Rows

                                TiposOperacion.Add(GetTipoOperacion(Row))

                            Next
                        End If
                    End If
                Else

                    Throw New Exception("No se ha especificado el objeto en el parámetro TipoOperacion")

                End If

                Return TiposOperacion

            Catch ex As Exception

                Dim msg As String = $"Exception at find tipo operacion <<{ex.Message}>>"
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Seeds the default operation types. The current list is loaded once; the empty-description
        ''' Ingreso entry, checked twice, is added to it when inserted. Each entry is inserted only
        ''' when Find, using that entry's own FindBy, returns Nothing.
        ''' </summary>
        Public Sub VerifyDefaultCFDTypes()

            Try

                ' Works through a separate DAO instance rather than Me, so the list load and the
                ' inserts use whatever connection string that new instance holds.
                Dim _DAO As New CLS_TipoOperacionDAO

                Dim TiposComprobante As List(Of CLS_TipoOperacionInfo) = _DAO.GetTiposComprobante()
                Dim TipoOp As CLS_TipoOperacionInfo

                TipoOp = New CLS_TipoOperacionInfo

                With TipoOp

                    .TypeDescription = "Ingreso"
                    ' "Ingreso" and "Facturacion" below both use TypeCFD.Ingreso, so whether both
                    ' are inserted depends on how TipoOp.FindBy compares entries.
                    .CFDType = TypeCFD.Ingreso

                    If TiposComprobante.Find(AddressOf TipoOp.FindBy) Is Nothing Then

                        _DAO.Insert(TipoOp)

                    End If
                End With

                TipoOp = New CLS_TipoOperacionInfo

                With TipoOp

                    .TypeDescription = "Egreso"
                    .CFDType = TypeCFD.Egreso

                    If TiposComprobante.Find(AddressOf TipoOp.FindBy) Is Nothing Then

                        _DAO.Insert(TipoOp)

                    End If
                End With

                TipoOp = New CLS_TipoOperacionInfo

                With TipoOp

                    .TypeDescription = "Facturacion"
                    .CFDType = TypeCFD.Ingreso

                    If TiposComprobante.Find(AddressOf TipoOp.FindBy) Is Nothing Then

                        _DAO.Insert(TipoOp)

                    End If
                End With

                TipoOp = New CLS_TipoOperacionInfo

                With TipoOp

                    .TypeDescription = "Traslado"
                    .CFDType = TypeCFD.Traslado

                    If TiposComprobante.Find(AddressOf TipoOp.FindBy) Is Nothing Then

                        _DAO.Insert(TipoOp)

                    End If
                End With

                TipoOp = New CLS_TipoOperacionInfo

                With TipoOp

                    .TypeDescription = "Nomina"
                    .CFDType = TypeCFD.Nomina

                End With

                ' The Find check sits outside the With block here, but it still tests the same
                ' TipoOp object, so it behaves the same way as the checks above.
                If TiposComprobante.Find(AddressOf TipoOp.FindBy) Is Nothing Then

                    _DAO.Insert(TipoOp)

                End If

                TipoOp = New CLS_TipoOperacionInfo

                With TipoOp

                    .TypeDescription = ""
                    ' The integer 5 is assigned directly rather than through a TypeCFD member.
                    .CFDType = 5

                End With

                If TiposComprobante.Find(AddressOf TipoOp.FindBy) Is Nothing Then

                    _DAO.Insert(TipoOp)

                End If

                TipoOp = New CLS_TipoOperacionInfo

                With TipoOp

                    .TypeDescription = ""
                    .CFDType = TypeCFD.Ingreso

                End With

                If TiposComprobante.Find(AddressOf TipoOp.FindBy) Is Nothing Then

                    _DAO.Insert(TipoOp)
                    ' Only this entry is added to the list after it is inserted, so the identical
                    ' entry checked next is tested against a list that already contains it.
                    TiposComprobante.Add(TipoOp)

                End If

                TipoOp = New CLS_TipoOperacionInfo

                With TipoOp

                    .TypeDescription = ""
                    .CFDType = TypeCFD.Ingreso

                End With

                If TiposComprobante.Find(AddressOf TipoOp.FindBy) Is Nothing Then

                    _DAO.Insert(TipoOp)

                End If


            Catch ex As Exception

                ' Wraps any failure from loading or inserting in a new Exception with only the
                ' message text, so CheckFields also fails when seeding fails.
                Dim msg As String = $"No fue posible validar registros predeterminados de Tipos de Operación {ex.Message}"
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Sub

#End Region

    End Class
End Namespace
