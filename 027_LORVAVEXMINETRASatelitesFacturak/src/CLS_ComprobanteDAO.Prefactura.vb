#Region "NameSpace"
Imports System.Data.SqlClient
Imports LORVAVEX.ENTITIES.CFDI.v33
Imports LORVAVEX.ENTITIES.CFDI
Imports LORVAVEX.ENTITIES.CFDI.v4
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports System.Text
Imports LORVAVEX.MINETRA.Satelites.Facturak.Constant
Imports LORVAVEX.MINETRA.Satelites.CFDLib
Imports System.Web.Services.Protocols
Imports System.Drawing.Imaging
Imports LORVAVEX.ENTITIES
Imports System.Data.Common
Imports LORVAVEX.ENTITIES.NOMINA
Imports System.Runtime.InteropServices
Imports System.Runtime.CompilerServices
Imports LORVAVEX
Imports System.Runtime.InteropServices.ComTypes
Imports System.Security.Policy
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports DevExpress.XtraReports.UI
Imports System.Drawing
#End Region

Partial Public Class CLS_ComprobanteDAO
    Inherits CLS_BaseDataObject

#Region "Carga Catálogos Contables"
    Private Function QuerySelectCatalogos(ByVal s() As String) As String
        Try
            Dim sb As New StringBuilder
            sb.AppendLine("DECLARE @empId INT                                                                            ")
            sb.AppendLine("SET @empId = (SELECT top 1 EMPRESID FROM EMPRESAS WHERE Habilitado = 1)                       ")
            sb.AppendLine("DECLARE @Consecutivo int                                                                      ")
            sb.AppendLine("SET @Consecutivo = ((SELECT top 1 ISNULL(TNL_CONSECUTIVO, 0)+1 FROM TNLCONSEC_CATALOGOS_2024 ")
            sb.AppendLine("               ORDER BY TNL_CONSECUTIVO DESC)                                                 ")
            sb.AppendLine("SET @Consecutivo = isnull(@Consecutivo, 1)      --  ENTITIES.EMPRESAS                       ")
            sb.AppendLine("INSERT INTO TNLCONSEC_CATALOGOS_2024                                                          ")
            sb.AppendLine("           (TNL_CONSECUTIVO                                                                   ")
            sb.AppendLine("           ,TNL_FECHAGENERACION                                                               ")
            sb.AppendLine("           ,TNL_IDENTIFICADORPROG                                                             ")
            sb.AppendLine("           ,TNL_IDARCHIVO                                                                     ")
            sb.AppendLine("           ,TNL_TIPOLOTE                                                                      ")
            sb.AppendLine("           ,TNL_IDENTIFICADORARCHIVO                                                          ")
            sb.AppendLine("           ,TNL_IDARCHIVOCONTABLE)                                                            ")
            sb.AppendLine("     VALUES                                                                                   ")
            sb.AppendLine("       (@Consecutivo,                                                                         ")
            sb.AppendLine("       N'{0}',                                                                                ")
            sb.AppendLine("       N'{1}',                                                                                ")
            sb.AppendLine("             0, 'C', '{2}', '')                                                               ")
            sb.AppendLine("           SELECT @Consecutivo                                                                ")
            Dim valores As String() = Array.ConvertAll(s, Function(v) If(v, String.Empty).Replace("'", "''"))
            Return String.Format(sb.ToString, valores)
        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region

#Region "Obtener Datos"
    Function GetDBTable(ByVal BookName As String, ByVal Fields As String, Optional Filters As String = "") As DataTable

        Dim lt_nombre_serv_tabla As String
        Dim header As String

        Try

            With New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {
                .ConnectionString = ConnectionString
                }
                lt_nombre_serv_tabla = .GetHeaderTableName(BookName.ToString.Trim)
            End With

            header = String.Empty

            If (Not String.IsNullOrEmpty(Filters.ToString.Trim)) Then
                header = String.Format(" where {0}=1 ", Filters)
            End If

            Return SqlHelper.ExecuteDatatable(String.Format("Select {0} from {1} {2}", Fields.ToString.Trim, lt_nombre_serv_tabla.ToString.Trim, header),
                                                ConnectionString)

        Catch
            Return Nothing

        End Try

    End Function
    Public Function GetComprobantesEmitidosRecPreFac(ByVal Anio As Integer, ByVal Mes As Integer) As DataTable

        Dim Query As String
        Dim Periodo As String
        Dim Header As String

        Try

            With New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {
                .ConnectionString = ConnectionString
                }
                Dim lt_SeriesFolio As String = String.Empty

                Header = .GetHeaderTableName(CLS_CatalogoCFDI.BOOK_FACTURA)

                'Si se es distributor se filtra por serieFolio de comp
                If (Not String.IsNullOrEmpty(Header)) Then

                    Dim lo_User_Serie_BAL As CLS_UserSerieBAL
                    lo_User_Serie_BAL = New CLS_UserSerieBAL()

                    If lo_User_Serie_BAL.GetUserSerie(LORVAVEX.EVRERA.GLOBAL.gUsuario.Login).Count > 0 Then
                        lt_SeriesFolio = String.Format(" AND {0}.SERIESFOLIOS IN (SELECT SERIESFOLIO FROM USER_SERIE_FOLIO WHERE login_name = '{1}')",
                                                        Header, If(LORVAVEX.EVRERA.GLOBAL.gUsuario.Login, String.Empty).Replace("'", "''"))
                    End If
                End If

                Periodo = CLS_CatalogoCFDI.BOOK_FACTURA & Format(Anio, "00") & Format(Mes, "00")

                Periodo = String.Format(FactInvoiceBalance.GET_COMPROBANTES_EMITIDOS, CLS_CatalogoCFDI.BOOK_FACTURA, Periodo)

                Query = String.Format("{0}", Periodo)

                Dim dtComprobantes As DataTable = ExecuteDatatable(Query, Nothing, Nothing)

                Query = String.Empty

                Dim total As Integer = dtComprobantes.Rows.Count
                Dim rowID As Integer = 1

                Dim BookName As String

                .GetHeaderTableName(CLS_CatalogoCFDI.BOOK_FACTURA)

                For Each o_Data As DataRow In dtComprobantes.Rows

                    '-- PREPARACIÓN DE LOS DATOS
                    BookName = .GetHeaderTableName(CInt(o_Data(NFE_COLUMN_BOOKID)))
                    Query &= String.Format(FactInvoiceBalance.GET_COMPROBANTES_EMITIDOS_QUERY_ANY_BY_FOLIO,
                                            BookName, Anio.ToString, Mes.ToString, lt_SeriesFolio)

                    Query &= IIf(total > rowID, String.Format(" {0} ", "UNION ALL"), String.Empty)
                    rowID += 1
                Next

                Return ExecuteDatatable(Query, Nothing, Nothing)

            End With

        Catch ex As Exception
            Throw ex
        End Try

    End Function

#End Region

#Region "PreFactura"

    Public Function ReconstruirPrefactura(ByVal BookID As Integer, ByVal ValorUnitario As Decimal, ByVal NoIdentificacion As String, ByVal NUMDOC As Integer) As Integer
        Dim dbCommand As New System.Text.StringBuilder

        Try
            dbCommand.AppendFormat("EXEC SP_PreFacturaRE_Create @BookId = {0},@ValorUnitario = {1},@Numident = '{2}',@NUMDOC = '{3}'", BookID, ValorUnitario, If(NoIdentificacion, String.Empty).Replace("'", "''"), NUMDOC)

            Return SqlHelper.ExecuteNonQuery(dbCommand.ToString, ConnectionString)

        Catch ex As Exception

            Throw ex
        End Try

    End Function

#End Region

#Region "Otras validaciones"

    Public Function GetEmployeedAll() As DataTable
        Try
            Return SqlHelper.ExecuteDatatable(Empleados.GET_EMPLEADOS, ConnectionString)

        Catch

            Return Nothing

        End Try

    End Function

    Public Function GetCountEmployees() As DataTable
        Try
            Return SqlHelper.ExecuteDatatable(Empleados.GET_COUNTEMPLOYEES, ConnectionString)

        Catch

            Return Nothing

        End Try


    End Function

    Public Function GetCatalogos() As DataTable
        Try
            Return SqlHelper.ExecuteDatatable(Empleados.GET_COUNTEMPLOYEES_ZALBENO, ConnectionString)

        Catch

            Return Nothing

        End Try
    End Function

    Public Function GetTopEmployeesAll(ByVal Registros As Integer) As DataTable

        Try
            Return SqlHelper.ExecuteDatatable(String.Format(Empleados.GET_TOPEMPLOYEES, Registros), ConnectionString)

        Catch

            Return Nothing

        End Try

    End Function

    Public Function MarcaEmployeeZalbeno(ByVal CveTrabajador As String) As Integer

        Try


            Dim lo_query As Object
            lo_query = String.Format(Empleados.UPDATE_EMPLOYEES_ZALBENO, CveTrabajador.Trim.Replace("'", "''"))

            SqlHelper.ExecuteNonQuery(lo_query, ConnectionString)

            Return 0


        Catch

            Throw

        End Try

    End Function

#End Region

#Region "CFD TYPE BY OPERTYPE"

    Public Function GetCFDTypeByOperType(ByVal OperType As Integer) As Integer

        Dim Header As String
        Dim Query As String
        Dim Data As DataTable
        Dim CFDType As Integer = 0


        Try

            With New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {
                .ConnectionString = ConnectionString
            }
                Header = .GetHeaderTableName(Factur_FACTTYPE.HEADER)

            End With

            If String.IsNullOrEmpty(Header) Then Exit Function

            Query = String.Format("SELECT * FROM {0} WHERE OPERTYPE = {1}", Header, OperType)

            Data = ExecuteDatatable(Query, Nothing, Nothing)

            If Data Is Nothing Then Exit Function

            If (Data.Rows.Count > 0) Then
                CFDType = System.Convert.ToInt32(Data.Rows(0)(Factur_FACTTYPE.CFDTYPE).ToString.Trim)
            End If
            Return CFDType

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    Public Function GetCresfact06(ByVal NumControl As String, ByVal BookId As Integer, ByVal SeriesFolios As String) As String

        Dim Header As String
        Dim Query As String
        Dim Data As DataTable
        Dim Cresfact As String = String.Empty

        Try

            Header = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {
                .ConnectionString = ConnectionString
            }.GetHeaderTableName(BookId)


            Query = String.Format("SELECT NUMSERIES, NUMFOLIO, NUMDOC, NUMCONTROL FROM {0} WHERE NUMCONTROL ='{1}' AND SERIESFOLIOS LIKE '{2}'", Header, NumControl.Trim.Replace("'", "''"), If(SeriesFolios, String.Empty).Replace("'", "''"))

            Data = ExecuteDatatable(Query, Nothing, Nothing)

            If Data Is Nothing Then Return Cresfact

            If (Data.Rows.Count > 0) Then
                Cresfact = Convert.ToString(Data.Rows(0)("NUMSERIES")) + "-" + Convert.ToString(Data.Rows(0)("NUMFOLIO")) + "-" + Convert.ToString(Data.Rows(0)("NUMDOC")) + "-" + Convert.ToString(Data.Rows(0)("NUMCONTROL"))

            End If

            Return Cresfact

        Catch

            Return Cresfact

        End Try

    End Function

#End Region

End Class
