' Loads the settings stored under the book key "GalbedexOnQCfg". Each method first resolves a
' header or detail table name through CLS_MAESTRA and substitutes it into a format string to build
' the query. The first header row is mapped onto a CLS_GalbedexOnQInfo, and the detail rows become
' a list that is attached to that object. Two further queries return a document id and a
' payment-method key as scalars from the system connection. Every method shares only BookName and
' the inherited ConnectionString, so the calls can be made in any order.
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces
Imports LORVAVEX.EVRERA.DataAccess
Imports System.Text
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Constants
Imports LORVAVEX.EVRERA.GLOBAL

Namespace DataLayer.Interfaces
    Partial Public Class CLS_GalbedexOnQDAO
        Inherits CLS_BaseDataObject
        ' Constants this class reads whose declarations the first commit lacks (each named for what it holds).
        Private Const GalbedexOnQ_00 As String = "GalbedexOnQ_00"
        Private Const GalbedexOnQ_01 As String = "GalbedexOnQ_01"
        Private Const GalbedexOnQ_02 As String = "GalbedexOnQ_02"
        Private Const GalbedexOnQ_03 As String = "GalbedexOnQ_03"
        Private Const GalbedexOnQ_04 As String = "GalbedexOnQ_04"
        Private Const GalbedexOnQ_05 As String = "GalbedexOnQ_05"
        Private Const GalbedexOnQ_06 As String = "GalbedexOnQ_06"
        Private Const GalbedexOnQ_07 As String = "GalbedexOnQ_07"
        Private Const GalbedexOnQ_08 As String = "GalbedexOnQ_08"
        Private Const GalbedexOnQ_09 As String = "GalbedexOnQ_09"
        Private Const GalbedexOnQ_10 As String = "GalbedexOnQ_10"
        Private Const GalbedexOnQ_11 As String = "GalbedexOnQ_11"
        Private Const GalbedexOnQ_12 As String = "GalbedexOnQ_12"
        Private Const GalbedexOnQ_13 As String = "GalbedexOnQ_13"
        Private Const GalbedexOnQ_14 As String = "GalbedexOnQ_14"
        Private Const GalbedexOnQ_15 As String = "GalbedexOnQ_15"
        Private Const GalbedexOnQ_16 As String = "GalbedexOnQ_16"
        Private Const GalbedexOnQ_17 As String = "GalbedexOnQ_17"
        Private Const GalbedexOnQ_18 As String = "GalbedexOnQ_18"
        Private Const GalbedexOnQ_19 As String = "GalbedexOnQ_19"
        Private Const GalbedexOnQ_20 As String = "GalbedexOnQ_20"
        Private Const GalbedexOnQ_21 As String = "GalbedexOnQ_21"
        Private Const GalbedexOnQ_22 As String = "GalbedexOnQ_22"
        Private Const GalbedexOnQ_23 As String = "GalbedexOnQ_23"
        Private Const GalbedexOnQ_24 As String = "GalbedexOnQ_24"
        Private Const GalbedexOnQ_25 As String = "GalbedexOnQ_25"
        Private Const GalbedexOnQ_26 As String = "GalbedexOnQ_26"
        Private Const GalbedexOnQ_27 As String = "GalbedexOnQ_27"
        Private Const GalbedexOnQ_28 As String = "GalbedexOnQ_28"
        Private Const GalbedexOnQ_29 As String = "GalbedexOnQ_29"
        Private Const GalbedexOnQ_30 As String = "GalbedexOnQ_30"
        Private Const GalbedexOnQ_31 As String = "GalbedexOnQ_31"
        ''' <summary>
        ''' LCH_08 is the message thrown whenever a table name cannot be resolved. LCH_02 is the
        ''' format that wraps any failure in GetDocumentId.
        ''' </summary>
        Private Const LCH_02 As String = "LCH_02"
        Private Const LCH_08 As String = "LCH_08"

#Region "Public Constants"
        ''' <summary>
        ''' This is the single key that every method here passes to CLS_MAESTRA, so the header and
        ''' detail tables always come from the same configuration book.
        ''' </summary>
        Public Const BookName As String = "GalbedexOnQCfg"
#End Region

#Region "Methods"
        ' "GET CONFIGURACIONES GENERALES"
        Public Function GalbedexOnQConfiguration() As CLS_GalbedexOnQInfo
            ' Passes a fresh info object, so any property the header row leaves unset keeps the
            ' entity's default value.
            Return GalbedexOnQConfiguration(New CLS_GalbedexOnQInfo)
        End Function

        ' "GET CONFIGURACIONES GENERALES"
        Public Function GalbedexOnQConfiguration(GalbedexOnQConfigurationInfo As CLS_GalbedexOnQInfo) As CLS_GalbedexOnQInfo
            Try
                ' Resolves the header table before any query runs. An empty or missing name aborts
                ' with LCH_08.
                Dim cRoles As CLS_MAESTRA = New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                Dim HeaderTableName As String = cRoles.GetHeaderTableName(BookName)
                Dim dtb As DataTable
                Dim drwHeader As DataRow
                If String.IsNullOrEmpty(HeaderTableName) Then
                    Throw New Exception(LCH_08)
                End If

                ' The header table name fills the placeholder in GalbedexOnQ_00, and the query
                ' runs on the instance ConnectionString. Only row 0 of the result is read, and any
                ' further rows are ignored.
                dtb = SqlHelper.ExecuteDatatable(String.Format(GalbedexOnQ_00, HeaderTableName), ConnectionString)
                If Not dtb Is Nothing And dtb.Rows.Count > 0 Then
                    drwHeader = dtb.Rows(0)
                    With GalbedexOnQConfigurationInfo
                        ' Nullable columns are copied only when they are not DBNull, so a
                        ' caller-supplied object keeps its own value for any column that comes
                        ' back null.
                        If Not IsDBNull(drwHeader(GalbedexOnQ_01)) Then .DirectorioDeEntrada = drwHeader(GalbedexOnQ_01)
                        If Not IsDBNull(drwHeader(GalbedexOnQ_02)) Then .DirectorioDeSalida = drwHeader(GalbedexOnQ_02)
                        ' IVA and ISH have no DBNull guard, so CDbl on a null value throws and the
                        ' exception reaches the caller.
                        .IVA = CDbl(drwHeader(GalbedexOnQ_03))
                        .ISH = CDbl(drwHeader(GalbedexOnQ_04))
                        If Not IsDBNull(drwHeader(GalbedexOnQ_05)) Then .Serie = drwHeader(GalbedexOnQ_05)
                        ' Each flag becomes True only when the column equals 1. A value of 0, 2 or
                        ' anything else gives False.
                        If drwHeader(GalbedexOnQ_06) = 1 Then
                            .PreFactPorUser = True
                        Else
                            .PreFactPorUser = False
                        End If
                        If Not IsDBNull(drwHeader(GalbedexOnQ_07)) Then .TipoInterfaz = drwHeader(GalbedexOnQ_07)
                        If drwHeader(GalbedexOnQ_08) = 1 Then
                            .FacturaMasDeUnaRazonSocial = True
                        Else
                            .FacturaMasDeUnaRazonSocial = False
                        End If
                        If Not IsDBNull(drwHeader(GalbedexOnQ_09)) Then .TipoBusqueda = drwHeader(GalbedexOnQ_09)
                        If Not IsDBNull(drwHeader(GalbedexOnQ_10)) Then .RFCPublicoGral = drwHeader(GalbedexOnQ_10)
                        If Not IsDBNull(drwHeader(GalbedexOnQ_11)) Then .SeriePublicoGral = drwHeader(GalbedexOnQ_11)
                        If Not IsDBNull(drwHeader(GalbedexOnQ_12)) Then .SerieCXC = drwHeader(GalbedexOnQ_12)
                        If Not IsDBNull(drwHeader(GalbedexOnQ_13)) Then .SerieBoletos = drwHeader(GalbedexOnQ_13)
                        If Not IsDBNull(drwHeader(GalbedexOnQ_14)) Then .SerieConsumos = drwHeader(GalbedexOnQ_14)
                        ' FGDevoluciones
                        If Not IsDBNull(drwHeader(GalbedexOnQ_15)) Then .HoraGeneraFG = drwHeader(GalbedexOnQ_15)
                        If Not IsDBNull(drwHeader(GalbedexOnQ_16)) Then .CorreoFG = drwHeader(GalbedexOnQ_16)
                        ' TCA
                        If Not IsDBNull(drwHeader(GalbedexOnQ_17)) Then .ServidorTCA = drwHeader(GalbedexOnQ_17)
                        If Not IsDBNull(drwHeader(GalbedexOnQ_18)) Then .UsuarioTCA = drwHeader(GalbedexOnQ_18)
                        If Not IsDBNull(drwHeader(GalbedexOnQ_19)) Then .PassTCA = drwHeader(GalbedexOnQ_19)
                        If Not IsDBNull(drwHeader(GalbedexOnQ_20)) Then .dbTCA = drwHeader(GalbedexOnQ_20)
                        ' Factura
                        If Not IsDBNull(drwHeader(GalbedexOnQ_21)) Then .AgruparDetalle = drwHeader(GalbedexOnQ_21)
                        If Not IsDBNull(drwHeader(GalbedexOnQ_22)) Then .EditarDetalle = drwHeader(GalbedexOnQ_22)
                        If Not IsDBNull(drwHeader(GalbedexOnQ_23)) Then .ImprimirFactura = drwHeader(GalbedexOnQ_23)
                    End With
                End If
                ' The detail list is loaded even when the header query returned no rows. It
                ' replaces any Detalle the caller had already set.
                GalbedexOnQConfigurationInfo.Detalle = GalbedexOnQConfigurationDetails()
                Return GalbedexOnQConfigurationInfo
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ' "GET CONFIGURACIONES GENERALES DETALLE"
        Public Function GalbedexOnQConfigurationDetails() As List(Of CLS_RenvovikOnQDetalleInfo)
            Dim cSql As String = String.Empty
            Try
                Dim cRoles As CLS_MAESTRA = New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                ' The detail table comes from the same BookName, but through GetDetailTableName
                ' rather than GetHeaderTableName.
                Dim ItemTableName As String = cRoles.GetDetailTableName(BookName)
                If String.IsNullOrEmpty(ItemTableName) Then
                    Throw New Exception(LCH_08)
                End If

                cSql = String.Format(GalbedexOnQ_24, ItemTableName)

                ' Runs through the inherited ExecuteDatatable with Nothing for both extra
                ' arguments, unlike the header query, which calls SqlHelper with ConnectionString.
                Dim dtb As DataTable = ExecuteDatatable(cSql, Nothing, Nothing)
                Dim cRes As List(Of CLS_RenvovikOnQDetalleInfo) = New List(Of CLS_RenvovikOnQDetalleInfo)
                ' A null or empty table yields an empty list, so callers never receive Nothing
                ' from this method.
                If Not dtb Is Nothing AndAlso dtb.Rows.Count > 0 Then
                    For Each oRow As DataRow In dtb.Rows
                        Dim cItem As New CLS_RenvovikOnQDetalleInfo
                        ' Each row becomes one item holding a product key and a description, added
                        ' in the order the rows come back.
                        cItem.ClaveProducto = oRow(GalbedexOnQ_25)
                        cItem.Descripcion = oRow(GalbedexOnQ_26)
                        cRes.Add(cItem)
                    Next
                End If
                Return cRes
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Same query as GalbedexOnQConfigurationDetails, returned as the raw table.
        ''' </summary>
        Public Function GalbedexOnQConfigurationDetailsTable() As DataTable
            Dim cSql As String = String.Empty
            Try
                Dim cRoles As CLS_MAESTRA = New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                ' The table lookup and the GalbedexOnQ_24 query must stay identical to
                ' GalbedexOnQConfigurationDetails for both methods to return the same rows.
                Dim ItemTableName As String = cRoles.GetDetailTableName(BookName)
                If String.IsNullOrEmpty(ItemTableName) Then
                    Throw New Exception(LCH_08)
                End If

                cSql = String.Format(GalbedexOnQ_24, ItemTableName)

                Return ExecuteDatatable(cSql, Nothing, Nothing)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Builds a batch from four lines, two of them formatted with the header table name, and
        ''' returns the single value it produces as the document id. The batch runs on
        ''' CONFIG.SystemConnectionString, not on the instance ConnectionString. The scalar is
        ''' converted implicitly to Integer on return.
        ''' </summary>
        Public Function GetDocumentId() As Integer
            Try
                Dim cRoles As CLS_MAESTRA = New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                Dim BodyTableName As String = cRoles.GetHeaderTableName(BookName)
                If String.IsNullOrEmpty(BodyTableName) Then
                    ' Unlike the other methods, this one treats LCH_08 as a format string and
                    ' passes BookName as its argument.
                    Throw New Exception(String.Format(LCH_08, BookName))
                End If
                Dim sql As New StringBuilder
                ' AppendLine ends each statement with a line break, so the lines reach the server
                ' as one multi-line batch.
                sql.AppendLine(String.Format(GalbedexOnQ_27, BodyTableName))
                sql.AppendLine(String.Format(GalbedexOnQ_28, BodyTableName))
                sql.AppendLine(GalbedexOnQ_29)
                sql.AppendLine(GalbedexOnQ_29)
                Return SqlHelper.ExecuteScalar(sql.ToString, CONFIG.SystemConnectionString)
            Catch ex As Exception
                ' Every failure, including a missing table name, is rewrapped with LCH_02 around
                ' the original message, written to the console and thrown again as a new
                ' exception.
                Dim msg As String = String.Format(LCH_02, ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Finds the payment-method key for a description by running a scalar query on the system
        ''' connection. The result is converted implicitly to String.
        ''' </summary>
        Public Function GetClaveMetododePago(DescMetodoPago As String) As String
            Dim SqlString As String = String.Empty
            Try
                ' Single quotes are doubled before substitution, so a description such as d'x
                ' becomes d''x and the apostrophe does not end the string literal in the SQL.
                SqlString = String.Format(GalbedexOnQ_30, Replace(DescMetodoPago, "'", "''"))
                Return SqlHelper.ExecuteScalar(SqlString, CONFIG.SystemConnectionString)
            Catch ex As Exception
                ' The wrapped message carries both the error text and the SQL that was tried, so
                ' the failing input can be seen in the console and the thrown exception.
                Dim msg As String = String.Format(GalbedexOnQ_31, ex.Message, SqlString)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function
#End Region

    End Class
End Namespace
