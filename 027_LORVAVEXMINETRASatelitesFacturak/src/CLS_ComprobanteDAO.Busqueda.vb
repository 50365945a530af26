Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.EVRERA.DataAccess


Partial Public Class CLS_ComprobanteDAO
    Inherits CLS_BaseDataObject

#Region "Busqueda de Comprobantes"

    Public Function GetComprobanteByNoControl(ByVal SerieName As String, ByVal NoControl As String) As CLS_ComprobanteInfo
        Dim ComprobanteInfo As CLS_ComprobanteInfo = Nothing
        Try
            If NoControl IsNot Nothing Then
                Dim DBBooks As DataTable = SqlHelper.ExecuteDatatable(MsgGetAllBooks, Me.ConnectionString)
                Dim Sql As StringBuilder = New StringBuilder()
                If DBBooks IsNot Nothing Then
                    If DBBooks.Rows.Count > 0 Then
                        For Each book As DataRow In DBBooks.Rows
                            If Not String.IsNullOrEmpty(book(CLS_Conf_Bloq.BookName_FieldName).ToString()) Then
                                If Not String.IsNullOrEmpty(Sql.ToString.Trim) Then
                                    Sql.AppendLine(MsgUnionAll)
                                End If
                                Sql.AppendLine(String.Format(MsgSelectComprobante, Me.GetComprobanteFieldList(False), book(CLS_Conf_Bloq.BookName_FieldName).ToString().Trim(), MsgWhere_N_Control, sqlEscape(NoControl), MsgAnd_Serie, sqlEscape(SerieName.Trim())))
                            End If
                        Next
                    End If
                End If
                If Not String.IsNullOrEmpty(Sql.ToString.Trim()) Then
                    Dim DBComprobantes As DataTable = SqlHelper.ExecuteDatatable(Sql.ToString, Me.ConnectionString)
                    If DBComprobantes IsNot Nothing AndAlso DBComprobantes.Rows.Count > 0 Then
                        ComprobanteInfo = Me.GetComprobante(DBComprobantes.Rows(0))
                    End If
                End If
            Else
                Throw New Exception(MsgParametroNoControlNull)
            End If
        Catch ex As Exception
            Dim msg As String = String.Format(MsgErrorGeneral_NoControl, ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
        Return ComprobanteInfo
    End Function

    Public Function GetComprobanteBySerieFolioFecha(ByVal SerieName As String, ByVal FolioNumber As String, ByVal Fecha As Date) As CLS_ComprobanteInfo
        Dim ComprobanteInfo As CLS_ComprobanteInfo = Nothing
        Try
            If SerieName IsNot Nothing Then
                Dim D_DBBooks As DataTable = SqlHelper.ExecuteDatatable(String.Format(MsgGetAllBooksByDate, Fecha.Year, Fecha.Month.ToString.PadLeft(2, "0")), Me.ConnectionString)
                Dim Sql As StringBuilder = New StringBuilder()

                If D_DBBooks IsNot Nothing AndAlso D_DBBooks.Rows.Count > 0 Then
                    For Each book As DataRow In D_DBBooks.Rows
                        If Not String.IsNullOrEmpty(book(CLS_Conf_Bloq.BookName_FieldName).ToString()) Then
                            If Not String.IsNullOrEmpty(Sql.ToString.Trim) Then
                                Sql.AppendLine(MsgUnionAll)
                            End If
                            Sql.AppendLine(String.Format(MsgSelectComprobanteSerieFolio, Me.GetComprobanteFieldList(False), book(CLS_Conf_Bloq.BookName_FieldName).ToString().Trim(), MsgAnd_Serie, sqlEscape(SerieName), MsgAnd_FolioNumber, sqlEscape(FolioNumber)))
                        End If
                    Next
                End If

                If Not String.IsNullOrEmpty(Sql.ToString.Trim) Then
                    Dim DBComprobantes As DataTable = SqlHelper.ExecuteDatatable(Sql.ToString, Me.ConnectionString)
                    If DBComprobantes IsNot Nothing AndAlso DBComprobantes.Rows.Count > 0 Then
                        ComprobanteInfo = Me.GetComprobante(DBComprobantes.Rows(0))
                    End If
                End If
            Else
                Throw New Exception(MsgParametroNoControlNull)
            End If
        Catch ex As Exception
            Dim msg As String = String.Format(MsgErrorGeneral, ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
        Return ComprobanteInfo
    End Function

    Public Function GetComprobanteBySerieFolio(ByVal ComprobanteInfo As CLS_ComprobanteInfo, Optional ByVal Fechafacturacion As Date = Nothing) As CLS_ComprobanteInfo
        Dim Year As String
        Dim Month As String

        Try
            If Fechafacturacion <> Nothing Then
                Year = Format(Fechafacturacion.Year, "00")
                Month = IIf(Fechafacturacion.Month < 10, String.Format("0{0}", Fechafacturacion.Month), Fechafacturacion.Month.ToString)

            Else
                Year = Format(ComprobanteInfo.InvoiceDate.Year, "00")
                Month = IIf(ComprobanteInfo.InvoiceDate.Month < 10, String.Format("0{0}", ComprobanteInfo.InvoiceDate.Month), ComprobanteInfo.InvoiceDate.Month.ToString)

            End If
            Dim Book_Name As String = String.Format(CLS_Conf_Bloq.BookName_Facturacion, CLS_Conf_Bloq.BookName_Regular, Year, Month)
            Dim Book_Id As Integer = New CLS_Conf_Bloq With {.ConnectionString = Me.ConnectionString}.GetBookId(Book_Name)
            Dim DBHeaderTable As String = New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}.GetHeaderTableName(Book_Name)

            Dim D_DBComprobante As DataTable = SqlHelper.ExecuteDatatable(String.Format(MsgGetComprobante_By_Folio, DBHeaderTable, sqlEscape(ComprobanteInfo.FolioSeries), sqlEscape(ComprobanteInfo.FolioNumber.ToString())), Me.ConnectionString)
            If D_DBComprobante IsNot Nothing AndAlso D_DBComprobante.Rows.Count > 0 Then
                Dim R_DBComprobante As DataRow = D_DBComprobante.Rows(0)
                GetComprobanteBySerieFolio = Me.GetComprobante(R_DBComprobante)
                GetComprobanteBySerieFolio.ComprobanteBookId = ComprobanteInfo.ComprobanteBookId
            End If
        Catch ex As Exception
            Throw New Exception(String.Format(MsgErrorGeneral, ex.Message))
        End Try
    End Function

    Public Function GetComprobanteByUUID(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As CLS_ComprobanteInfo
        Dim Year As String
        Dim Month As String
        Try
            Year = Format(ComprobanteInfo.InvoiceDate.Year, "00")
            Month = IIf(ComprobanteInfo.InvoiceDate.Month < 10, String.Format("0{0}", ComprobanteInfo.InvoiceDate.Month), ComprobanteInfo.InvoiceDate.Month.ToString)
            Dim Book_Name As String = String.Format(CLS_Conf_Bloq.BookName_Facturacion, CLS_Conf_Bloq.BookName_Regular, Year, Month)
            Dim Book_Id As Integer = New CLS_Conf_Bloq With {.ConnectionString = Me.ConnectionString}.GetBookId(Book_Name)
            Dim DBHeaderTable As String = New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}.GetHeaderTableName(Book_Name)

            Dim D_DBComprobante As DataTable = SqlHelper.ExecuteDatatable(String.Format(MsgGetComprobante_By_UUID, DBHeaderTable, sqlEscape(ComprobanteInfo.UUID)), Me.ConnectionString)
            If D_DBComprobante IsNot Nothing Then
                If D_DBComprobante.Rows.Count > 0 Then
                    Dim R_DBComprobante As DataRow = D_DBComprobante.Rows(0)
                    GetComprobanteByUUID = Me.GetComprobante(R_DBComprobante)
                    GetComprobanteByUUID.ComprobanteBookId = ComprobanteInfo.ComprobanteBookId
                End If
            End If
        Catch ex As Exception
            Throw New Exception(String.Format(MsgErrorGeneralByUUID, ex.Message))
        End Try
    End Function

    Public Function GetComprobante(ByVal UUID As String) As CLS_ComprobanteInfo
        Dim ComprobanteInfo As CLS_ComprobanteInfo = Nothing
        Try
            If Not String.IsNullOrEmpty(UUID) Then
                Dim DBBooks As DataTable = SqlHelper.ExecuteDatatable(MsgGetAllBooks, Me.ConnectionString)
                Dim Sql As StringBuilder = New StringBuilder()
                If DBBooks IsNot Nothing Then
                    If DBBooks.Rows.Count > 0 Then
                        For Each book As DataRow In DBBooks.Rows
                            If Not String.IsNullOrEmpty(book(CLS_Conf_Bloq.BookName_FieldName).ToString()) Then
                                If Not String.IsNullOrEmpty(Sql.ToString.Trim) Then
                                    Sql.AppendLine(MsgUnionAll)
                                End If
                                Sql.AppendLine(String.Format(MsgGetComprobante_By_UUID_Books, Me.GetComprobanteFieldList(False), book(CLS_Conf_Bloq.BookName_FieldName).ToString().Trim(), MsgWhere_UUID, sqlEscape(UUID)))
                            End If
                        Next
                    End If
                End If
                If Not String.IsNullOrEmpty(Sql.ToString.Trim()) Then
                    Dim DBComprobantes As DataTable = SqlHelper.ExecuteDatatable(Sql.ToString, Me.ConnectionString, 600)
                    If DBComprobantes IsNot Nothing AndAlso DBComprobantes.Rows.Count > 0 Then
                        ComprobanteInfo = Me.GetComprobante(DBComprobantes.Rows(0))
                    End If
                End If
            Else
                Throw New Exception(MsgParametroNoControlNull)
            End If
        Catch ex As Exception
            Dim msg As String = String.Format(MsgErrorGeneralFindById, ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
        Return ComprobanteInfo
    End Function

    Public Function GetComprobantebyOPID(ByVal OpID As String) As CLS_ComprobanteInfo
        Dim ComprobanteInfo As CLS_ComprobanteInfo = Nothing
        Try
            If Not String.IsNullOrEmpty(OpID) Then
                Dim DBBooks As DataTable = SqlHelper.ExecuteDatatable(MsgGetAllBooks, Me.ConnectionString)
                Dim Sql As StringBuilder = New StringBuilder()
                If DBBooks IsNot Nothing Then
                    If DBBooks.Rows.Count > 0 Then
                        For Each book As DataRow In DBBooks.Rows
                            If Not String.IsNullOrEmpty(book(CLS_Conf_Bloq.BookName_FieldName).ToString()) Then
                                If Not String.IsNullOrEmpty(Sql.ToString.Trim) Then
                                    Sql.AppendLine(MsgUnionAll)
                                End If
                                Sql.AppendLine(String.Format(MsgGetComprobante_By_UUID_Books, Me.GetComprobanteFieldList(False), book(CLS_Conf_Bloq.BookName_FieldName).ToString().Trim(), MgsWhere_OP_ID, sqlEscape(OpID)))
                            End If
                        Next
                    End If
                End If
                If Not String.IsNullOrEmpty(Sql.ToString.Trim()) Then
                    Dim DBComprobantes As DataTable = SqlHelper.ExecuteDatatable(Sql.ToString, Me.ConnectionString, 600)
                    If DBComprobantes IsNot Nothing AndAlso DBComprobantes.Rows.Count > 0 Then
                        ComprobanteInfo = Me.GetComprobante(DBComprobantes.Rows(0))
                    End If
                End If
            Else
                Throw New Exception(MsgParametroNoControlNull)
            End If
        Catch ex As Exception
            Dim msg As String = String.Format(MsgErrorGeneral_OPID, ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
        Return ComprobanteInfo
    End Function

    Public Function GetComprobante(ByVal UUID As String, ByVal Transaction As CLS_SqlCommandWithTransaction) As CLS_ComprobanteInfo
        Dim ComprobanteInfo As CLS_ComprobanteInfo = Nothing
        Try
            If Not String.IsNullOrEmpty(UUID) Then
                Dim DBBooks As DataTable = Transaction.ExecuteDatable(MsgGetAllBooks)
                Dim Sql As StringBuilder = New StringBuilder()
                If DBBooks IsNot Nothing Then
                    If DBBooks.Rows.Count > 0 Then
                        For Each book As DataRow In DBBooks.Rows
                            If Not String.IsNullOrEmpty(book(CLS_Conf_Bloq.BookName_FieldName).ToString()) Then
                                If Not String.IsNullOrEmpty(Sql.ToString.Trim) Then
                                    Sql.AppendLine(MsgUnionAll)
                                End If
                                Sql.AppendLine(String.Format(MsgGetComprobante_By_UUID_Books, Me.GetComprobanteFieldList(False), book(CLS_Conf_Bloq.BookName_FieldName).ToString().Trim(), MsgWhere_UUID, sqlEscape(UUID)))
                            End If
                        Next
                    End If
                End If
                If Not String.IsNullOrEmpty(Sql.ToString.Trim()) Then
                    Dim DBComprobantes As DataTable = Transaction.ExecuteDatable(Sql.ToString)
                    If DBComprobantes IsNot Nothing AndAlso DBComprobantes.Rows.Count > 0 Then
                        ComprobanteInfo = Me.GetComprobante(DBComprobantes.Rows(0))
                    End If
                End If
            Else
                Throw New Exception(MsgParametroNoControlNull)
            End If
        Catch ex As Exception
            Dim msg As String = String.Format(MsgErrorGeneralFindById, ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
        Return ComprobanteInfo
    End Function

    Public Function GetComprobante(ByVal UUID As String, ByVal BookName As String) As CLS_ComprobanteInfo
        Dim ComprobanteInfo As CLS_ComprobanteInfo = Nothing
        Try
            If Not String.IsNullOrEmpty(UUID) AndAlso Not String.IsNullOrEmpty(BookName) Then
                Dim DBHeaderTable As String = New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}.GetHeaderTableName(BookName)
                If Not String.IsNullOrEmpty(DBHeaderTable) Then
                    Dim Sql As New StringBuilder
                    Sql.AppendLine(String.Format(MsgGetComprobante_By_UUID_Books, Me.GetComprobanteFieldList(False), DBHeaderTable, MsgWhere_UUID, sqlEscape(UUID)))
                    Dim DBComprobantes As DataTable = SqlHelper.ExecuteDatatable(Sql.ToString, Me.ConnectionString)
                    If DBComprobantes IsNot Nothing AndAlso DBComprobantes.Rows.Count > 0 Then
                        ComprobanteInfo = Me.GetComprobante(DBComprobantes.Rows(0))
                    End If
                Else
                    Throw New Exception(String.Format(MsgErrorTableNoExists, BookName))
                End If
            Else
                Throw New Exception(MsgParametroNoControlNull)
            End If
        Catch ex As Exception
            Dim msg As String = String.Format(MsgErrorGeneralFindById, ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
        Return ComprobanteInfo
    End Function

    Public Function GetComprobanteBySerieFolioConcentrador(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal LocalConnStr As String, ByVal RemoteConnStr As String) As CLS_ComprobanteInfo
        Dim Year As String
        Dim Month As String

        Try
            Year = Format(ComprobanteInfo.InvoiceDate.Year, "00")
            Month = IIf(ComprobanteInfo.InvoiceDate.Month < 10, String.Format("0{0}", ComprobanteInfo.InvoiceDate.Month), ComprobanteInfo.InvoiceDate.Month.ToString)
            Dim Book_Name As String = String.Format(CLS_Conf_Bloq.BookName_Facturacion, CLS_Conf_Bloq.BookName_Regular, Year, Month)
            Dim Book_Id As Integer = MOD_Funciones.GetBookIdConcentrador(Book_Name, RemoteConnStr)
            Dim DBHeaderTable As String = MOD_Funciones.GetHeaderTableNameConcentrador(Book_Id, RemoteConnStr)
            Dim DBComprobante As DataTable = SqlHelper.ExecuteDatatable(String.Format(MsgGetComprobante_By_Folio_Concentrador, DBHeaderTable, sqlEscape(ComprobanteInfo.FolioSeries), sqlEscape(ComprobanteInfo.FolioNumber.ToString()), ComprobanteInfo.codeProject), RemoteConnStr)
            If DBComprobante IsNot Nothing Then
                If DBComprobante.Rows.Count > 0 Then
                    Dim R_DBComprobante As DataRow = DBComprobante.Rows(0)
                    GetComprobanteBySerieFolioConcentrador = Me.GetComprobante(R_DBComprobante)
                    GetComprobanteBySerieFolioConcentrador.ComprobanteBookId = ComprobanteInfo.ComprobanteBookId
                End If

            End If

        Catch ex As Exception
            Throw New Exception(String.Format(MsgErrorGeneral, ex.Message))
        End Try
    End Function

    Public Function GetComprobanteBySerieFolio(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal Book_Name As String) As CLS_ComprobanteInfo
        Dim DBComprobante As DataTable
        Try
            If ComprobanteInfo.FolioNumber Is Nothing Then
                Throw New Exception(MsgParametroFolioNumberNoNull)
            End If
            Dim Book_Id As Integer = New CLS_Conf_Bloq With {.ConnectionString = Me.ConnectionString}.GetBookId(Book_Name)
            Dim DBHeaderTable As String = New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}.GetHeaderTableName(Book_Name)
            Dim Sql As String = String.Format(MsgGetComprobanteBySerieFolio, DBHeaderTable, sqlEscape(ComprobanteInfo.FolioSeries), sqlEscape(ComprobanteInfo.FolioNumber.ToString()), ComprobanteInfo.EmisorRFC)
            DBComprobante = Me.ExecuteDatatable(Sql, Nothing, Nothing)
            If DBComprobante IsNot Nothing AndAlso DBComprobante.Rows.Count > 0 Then
                Dim R_DBComprobante As DataRow = DBComprobante.Rows(0)
                GetComprobanteBySerieFolio = Me.GetComprobante(R_DBComprobante)
                GetComprobanteBySerieFolio.ComprobanteBookId = ComprobanteInfo.ComprobanteBookId
            End If
        Catch ex As Exception
            Throw New Exception(String.Format(MsgErrorGeneral, ex.Message))
        End Try
    End Function

    Public Function GetComprobanteByUuidFecha(ByVal UUID As String, ByVal Fecha As Date) As CLS_ComprobanteInfo
        Using Trx As New CLS_SqlCommandWithTransaction(Me.ConnectionString)
            Return Me.GetComprobanteByUuidFecha(UUID, Fecha, Trx)
        End Using
    End Function

    Public Function GetComprobanteByUuidFecha(ByVal UUID As String, ByVal Fecha As Date, ByVal Transaction As CLS_SqlCommandWithTransaction) As CLS_ComprobanteInfo
        Dim ComprobanteInfo As CLS_ComprobanteInfo = Nothing
        Try
            If Not String.IsNullOrEmpty(UUID) Then
                Dim Sql As String = String.Format(MsgGetComprobanteMasterByDate, Fecha.Year, Fecha.Month.ToString().PadLeft(2, "0"))
                Dim D_DBBooks As DataTable = Transaction.ExecuteDatable(Sql)
                Dim Text As StringBuilder = New StringBuilder
                If D_DBBooks IsNot Nothing AndAlso D_DBBooks.Rows.Count > 0 Then
                    For Each book As DataRow In D_DBBooks.Rows
                        If Not String.IsNullOrEmpty(book(CLS_Conf_Bloq.BookName_FieldName).ToString()) Then
                            If Not String.IsNullOrEmpty(Text.ToString.Trim) Then
                                Text.AppendLine(MsgUnionAll)
                            End If
                            Text.AppendLine(String.Format(MsgGetComprobante_By_UUID_Books, Me.GetComprobanteFieldList(False), book(CLS_Conf_Bloq.BookName_FieldName).ToString().Trim(), MsgWhere_UUID, sqlEscape(UUID)))
                        End If
                    Next
                End If

                If Not String.IsNullOrEmpty(Text.ToString.Trim()) Then
                    Dim D_DBComprobante As DataTable = Transaction.ExecuteDatable(Text.ToString)
                    If D_DBComprobante IsNot Nothing AndAlso D_DBComprobante.Rows.Count > 0 Then
                        ComprobanteInfo = Me.GetComprobante(D_DBComprobante.Rows(0))
                    End If
                End If
            Else
                Throw New Exception(MsgParametroNoControlNull)
            End If
        Catch ex As Exception
            Dim msg As String = String.Format(MsgErrorGeneralFindById_Date, ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
        Return ComprobanteInfo
    End Function

    Public Function GetComprobanteByUUID(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal Book_Name As String) As CLS_ComprobanteInfo
        Dim DBComprobante As DataTable = Nothing
        Try
            Dim Book_Id As Integer = New CLS_Conf_Bloq With {.ConnectionString = Me.ConnectionString}.GetBookId(Book_Name)
            Dim DBHeaderTable As String = New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}.GetHeaderTableName(Book_Name)
            Dim Sql As String = String.Format(MsgGetComprobanteByIdFiscal, DBHeaderTable, sqlEscape(ComprobanteInfo.UUID), ComprobanteInfo.EmisorRFC)
            DBComprobante = Me.ExecuteDatatable(Sql, Nothing, Nothing)
            If DBComprobante IsNot Nothing Then
                If DBComprobante.Rows.Count > 0 Then
                    Dim R_DBComprobante As DataRow = DBComprobante.Rows(0)
                    GetComprobanteByUUID = Me.GetComprobante(R_DBComprobante)
                    GetComprobanteByUUID.ComprobanteBookId = ComprobanteInfo.ComprobanteBookId
                End If
            End If
        Catch ex As Exception
            Throw New Exception(String.Format(MsgErrorGeneralByUUID, ex.Message))
        End Try
    End Function
#End Region

End Class
