' Reads and writes payment-account records (key, description, accounting account and sequence id)
' kept in the "RecepcionPagosCuenta" book. Most reads first ask CLS_MAESTRA for the book's
' physical header table and then build SQL against it, but GetCuentaByDescripcion queries the book
' name directly as a table. Inserts and updates go through Functions.InsertinBook and UpdateinBook
' with a list of field values. Every call shares the ConnectionString property, which the
' constructor fills from global configuration when it can.
Option Explicit On
#Region " LORVAVEX IMPORTS "
Imports Microsoft.VisualBasic

Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums
Imports LORVAVEX.EVRERA.DataAccess

Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.EVRERA.Filters
#End Region
Namespace DataLayer.Complementos

    Public Class CLS_CuentaPagoDAL
        ' Constants this class reads whose declarations the first commit lacks (each named for what it holds).
        Private Const CLAVEField As String = "CLAVEField"
        Private Const CONSECUTIVOField As String = "CONSECUTIVOField"
        Private Const CUENTA_CONTABLEField As String = "CUENTA_CONTABLEField"
        Private Const DESCRIPCIONField As String = "DESCRIPCIONField"
        ''' <summary>
        ''' Logical book name; the physical table name comes from CLS_MAESTRA.GetHeaderTableName,
        ''' and the same text is also written literally into GetCuentaByDescripcion's SQL.
        ''' </summary>
        Public Const BookName As String = "RecepcionPagosCuenta"
        Public Property ConnectionString As String
        ''' <summary>
        ''' Copies SystemConnectionString only when the global config exists and the value is
        ''' non-empty; otherwise ConnectionString stays Nothing, and callers must set it before any
        ''' query.
        ''' </summary>
        Sub New()
            If Not EVRERA.GLOBAL.CONFIG Is Nothing AndAlso Not String.IsNullOrEmpty(EVRERA.GLOBAL.CONFIG.SystemConnectionString) Then
                Me.ConnectionString = EVRERA.GLOBAL.CONFIG.SystemConnectionString
            End If
        End Sub

        ''' <summary>
        ''' Returns the first matching row mapped by FillObject, or Nothing when the book has no
        ''' header table or no row matches.
        ''' </summary>
        Public Function GetEntityObject(Code As String) As CLS_CuentaPagoInfo
            Dim infoResult As CLS_CuentaPagoInfo = Nothing
            Dim idxTableName As String = New CLS_MAESTRA() With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)

            If Not String.IsNullOrEmpty(idxTableName) Then
                ' A Nothing code is treated as an empty string, and single quotes are doubled so a
                ' key such as O'X becomes 'O''X' inside the literal.
                Dim dtResult As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE {1} = '{2}'", idxTableName, CLAVEField, If(Code, String.Empty).Replace("'", "''")), ConnectionString)
                If Not dtResult Is Nothing Then
                    If dtResult.Rows.Count > 0 Then
                        infoResult = FillObject(dtResult.Rows(0))
                    End If
                End If
            End If

            Return infoResult
        End Function

        ''' <summary>
        ''' Text columns are trimmed; Id keeps its default when the sequence column is DBNull, and a
        ''' Nothing row yields Nothing.
        ''' </summary>
        Private Function FillObject(dRow As DataRow) As CLS_CuentaPagoInfo
            Dim InfoResult As CLS_CuentaPagoInfo = Nothing

            If Not dRow Is Nothing Then
                Dim currentInfo As New CLS_CuentaPagoInfo
                With currentInfo
                    .Clave = dRow(CLAVEField).ToString.Trim
                    .CuentaContable = dRow(CUENTA_CONTABLEField).ToString.Trim
                    .Descripcion = dRow(DESCRIPCIONField).ToString.Trim
                    If Not IsDBNull(dRow(CONSECUTIVOField)) Then
                        .Id = dRow(CONSECUTIVOField)
                    End If
                End With
                InfoResult = currentInfo
            End If

            Return InfoResult
        End Function

        ''' <summary>
        ''' True when the header table holds at least one row; when the table name cannot be
        ''' resolved, execution falls off the end, so the Boolean default False is returned.
        ''' </summary>
        Function TieneRegistros() As Boolean
            Dim lkdal As CLS_MAESTRA = New CLS_MAESTRA() With {.ConnectionString = ConnectionString}
            Dim idxTableName As String = lkdal.GetHeaderTableName(BookName)

            If Not String.IsNullOrEmpty(idxTableName) Then
                Return CInt(SqlHelper.ExecuteScalar(
                    String.Format("SELECT ISNULL(COUNT(*),0) FROM {0} WHERE 1=1", idxTableName), ConnectionString)) > 0
            End If
        End Function

        ''' <summary>
        ''' Has no declared return type, so it returns Object: the CUENTA_CONTABLE value of the
        ''' first match, or String.Empty when no row matches or an error occurs.
        ''' </summary>
        Function GetCuentaByDescripcion(Descripcion As String)
            Try
                Dim sb = New Text.StringBuilder
                Dim dt As DataTable

                sb.AppendLine(String.Format("SELECT * FROM RecepcionPagosCuenta"))
                sb.AppendLine(String.Format("WHERE Descripcion = '{0}'", If(Descripcion, String.Empty).Replace("'", "''")))
                ' Ordering by Clave makes the row with the lowest key win when several rows share
                ' a description.
                sb.AppendLine(String.Format("ORDER BY Clave"))

                dt = SqlHelper.ExecuteDatatable(sb.ToString, ConnectionString)

                ' And evaluates both sides, so a Nothing table still reads dt.Rows and throws; the
                ' empty Catch then turns that into String.Empty.
                If Not dt Is Nothing And dt.Rows.Count > 0 Then
                    Return dt.Rows(0).Item("CUENTA_CONTABLE")
                End If
            Catch
            End Try

            Return String.Empty
        End Function

        ''' <summary>
        ''' Sends key, description (as memo) and accounting account to the book and returns
        ''' InsertinBook's integer result; Id is not sent.
        ''' </summary>
        Public Function Insert(CuentaPagoInfo As CLS_CuentaPagoInfo) As Integer
            Dim Fields As New List(Of CLS_FieldValues)

            With CuentaPagoInfo
                Fields.Add(New CLS_FieldValues(CLAVEField, .Clave, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.StringType))
                Fields.Add(New CLS_FieldValues(DESCRIPCIONField, .Descripcion, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.MemoType))
                Fields.Add(New CLS_FieldValues(CUENTA_CONTABLEField, .CuentaContable, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.StringType))
            End With

            Return Functions.InsertinBook(BookName, Fields, Nothing, ConnectionString)
        End Function

        ''' <summary>
        ''' The key is left out, so an update changes only description and account on the row chosen
        ''' by Id.
        ''' </summary>
        Public Function Update(CuentaPagoInfo As CLS_CuentaPagoInfo) As Integer
            Dim Fields As New List(Of CLS_FieldValues)

            With CuentaPagoInfo
                Fields.Add(New CLS_FieldValues(DESCRIPCIONField, .Descripcion, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.MemoType))
                Fields.Add(New CLS_FieldValues(CUENTA_CONTABLEField, .CuentaContable, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.StringType))
            End With
            Return Functions.UpdateinBook(BookName, Fields, Nothing, CuentaPagoInfo.Id, ConnectionString)
        End Function

        ''' <summary>
        ''' Aliases the columns as ID, Clave, Descripcion and Cuenta; unlike the other reads, it
        ''' throws when the book has no header table.
        ''' </summary>
        Public Function GetSimpleHelpTable() As DataTable
            Dim idxTableName As String = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)

            If Not String.IsNullOrEmpty(idxTableName) Then
                Return LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("SELECT {0} AS ID, {1} AS Clave, {2} AS Descripcion, {3} AS Cuenta FROM {4}",
                                     CONSECUTIVOField,
                                     CLAVEField,
                                     DESCRIPCIONField,
                                     CUENTA_CONTABLEField,
                                     idxTableName), ConnectionString)
            Else
                Throw New Exception(String.Format("No existe el libro '{0}'", BookName))
            End If
        End Function

    End Class

End Namespace
